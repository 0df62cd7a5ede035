Imports System.Web

Imports System.Drawing
Imports Microsoft.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Xml

Imports ESWeb10.ESWeb10.publicCls

Partial Public Class Main1
    Inherits ESBasePage

    Public Enum clickedBtnSave
        notClicked = 0
        clicked = 1
    End Enum

    ''' <summary>
    ''' Book model behind every render step; ESBook_new fills it on the first request, ESBook_load
    ''' restores it from the session on postbacks, and SaveBookToSession stores it again at the end
    ''' of each PreRender.
    ''' </summary>
    Public moBaseBook As BaseBook
    ''' <summary>
    ''' Rebuilt on every request by ESBook_new or ESBook_load; its maMenus and maRuleMenus
    ''' collections are serialized into the menu script in Page_PreRender.
    ''' </summary>
    Private m_oBook As WebBook

    ''' <summary>
    ''' Set in Page_Load from the browser name; True when the name contains "IE" or "ie", False when
    ''' the name is empty.
    ''' </summary>
    Private bIE As Boolean = True
    ''' <summary>
    ''' Set when the session has no connection or the book cannot be created; Page_PreRender then
    ''' only reports pageLoadError to the client and skips all table rendering.
    ''' </summary>
    Private mbEnd As Boolean = False
    ''' <summary>
    ''' Guards ESBook_load so that a postback event handler running after Page_Load does not reload
    ''' the book from the session a second time.
    ''' </summary>
    Private mbLoadedBook As Boolean = False '加载好书

    ''' <summary>
    ''' Filled by createCssFile from the book's standard node and written into the generated body
    ''' rule; the size is always reset to 10 there.
    ''' </summary>
    Private msFontName As String = ""
    Private msFontSize As String = "10"
    Private Const cstMainTableClassName = "SimpleResultTable"
    Private Const cstHeadClassName = "SimpleResultTableHead"
    Private Const cstHeaderHeight As String = "22px"
    Private Const cstHeaderWidth As String = "38px"

    ''' <summary>
    ''' Cap on rows rendered per sheet in createWindow_fillTable; zero or a negative value means no
    ''' cap, because the smaller of cap and sheet rows is then not positive and the full row count
    ''' is used instead.
    ''' </summary>
    Private mlLoadingMaxRows As Long
    ''' <summary>
    ''' Sent to the client as ES.ActiveBook.LoadingRows; Page_Init1 replaces a zero or negative
    ''' setting with 500.
    ''' </summary>
    Private mlLoadingRows As Long

    ''' <summary>
    ''' Runs in the Init stage, so both row limits are ready before Load and PreRender use them.
    ''' </summary>
    Protected Sub Page_Init1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        ' A missing LoadingMaxRows setting yields 0, which createWindow_fillTable treats as
        ' unlimited.
        mlLoadingMaxRows = CLng(publicCls.GetSettings("LoadingMaxRows", 0))
        mlLoadingRows = CLng(publicCls.GetSettings("LoadingRows", 500))
        If mlLoadingRows <= 0 Then mlLoadingRows = 500
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The page stops only when both the connection and the notice markers are missing; a
        ' request carrying just a notice marker still continues.
        If Session("conn") Is Nothing And Session("notice") Is Nothing Then
            errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
            errWindow.innerScript(Me, "openError();")
            mbEnd = True
            Exit Sub
        End If

        ' An empty browser name gives False; otherwise the name is searched for "IE" in upper or
        ' lower case only.
        bIE = IIf(Request.Browser.Browser <> String.Empty, (Request.Browser.Browser.IndexOf("IE") >= 0 Or Request.Browser.Browser.IndexOf("ie") >= 0), False)

        ' First request builds a new book from the query string; a postback instead restores the
        ' cached book unless an earlier step already did.
        If Not Me.IsPostBack Then
            ' Data binding depends on the resource manager mRm being available.
            If Not mRm Is Nothing Then Me.Page.DataBind()
            ' Resets the save-button flag to notClicked (0) only on the first request; postbacks
            ' keep the value the client posts back.
            hidClickedBtnSave.Value = clickedBtnSave.notClicked
            ' On failure ESBook_new has already reported the error (unless showErr was requested),
            ' so only the client error window is opened and rendering is cancelled through mbEnd.
            If Not ESBook_new() Then
                errWindow.innerScript(Me, "openError();")
                mbEnd = True
                Exit Sub
            Else
                ' Input-variable XML is copied into a hidden field only when at least one InputVar
                ' element exists; angle brackets are turned into entities so the markup survives
                ' inside the field value.
                If moBaseBook.moRulesInputsRoot.GetElementsByTagName("InputVar").Count > 0 Then
                    hidInputVars.Value = moBaseBook.moRulesInputsRoot.OuterXml
                    hidInputVars.Value = Replace(Replace(Me.hidInputVars.Value, "<", "&lt;"), ">", "&gt;")
                End If

                '创建css文件.
                createCssFile()
            End If

        Else
            ' Postbacks rely on ViewState("thisBookKey") written during the previous PreRender to
            ' find the cached book.
            If Not Me.mbLoadedBook Then ESBook_load()
        End If

        ' Runs on every request so GridRules rows exist before dealMenu in PreRender reads their
        ' checkboxes.
        bindAppRulesGrid()

    End Sub

    ''' <summary>
    ''' Order matters here: menus are settled before they are serialized, the sheet panels are built
    ''' before they are filled, the tables are filled before the cell map walks them, and the book
    ''' is cached only after all of these have changed it.
    ''' </summary>
    Private Sub Page_PreRender(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        ' With mbEnd set no book may be loaded, so every later step that reads moBaseBook is
        ' skipped.
        If mbEnd Then
            Dim s As String = ""
            s += "ES.ActiveBook.pageLoadError = true ;" & vbCrLf
            errWindow.innerScript(Me, s, , "activebook", , 0)
            Exit Sub
        End If
        ' createCssFile runs only on the first request; on postbacks the stylesheet name comes
        ' back through the posted hidCssFile1 field, while hidCssFile receives the book's kk
        ' value.
        hidCssFile.Value = moBaseBook.BookProp.kk
        ' Must run before the menu script below, because dealMenu can add or disable entries in
        ' m_oBook.maMenus.
        dealMenu()

        ' Print header and footer settings are pushed only on the first request, and only when a
        ' template root exists and print properties are non-empty.
        If (Not IsPostBack AndAlso moBaseBook.moTpRoot IsNot Nothing) And moBaseBook.msPrintProp.Length > 0 Then    '模板时复制第四张表的页眉页脚设置
            setPrintProp(Me, moBaseBook.msPrintProp)
        End If

        ' Copy blocking is applied only when the book forbids copying and is also read-only.
        If moBaseBook.BookProp.ForbidCopy And moBaseBook.BookProp.IsReadOnly = True Then
            forbidCopy()
        End If
        ' Marks unparsed formula cells and reports them before the tables are rendered.
        getErrorFormula()
        moBaseBook.MakeArrv_PreRender()
        ' createWindow creates the Panel{n} containers and empty Grid{n} tables that
        ' createWindow_fillTables then locates by ID, so the two calls must stay in this order.
        createWindow() '创建用于显示window...
        createWindow_fillTables()
        '发送行数据、单元格样式数据、行列层隐藏数据到客户端.
        '====begin
        If Not moBaseBook.moChartsRoot Is Nothing Then
            setChartsObj(Me, moBaseBook.moChartsRoot, moBaseBook.moBkRoot, Nothing)
            setCharts(moBaseBook.moChartsRoot, moBaseBook.ArrV)
        End If

        ' The cell map reads the filled Grid tables, so it must follow createWindow_fillTables;
        ' read-only books skip it and the client cache.
        If moBaseBook.BookProp.IsReadOnly = False Then forClient_makeCellMap()
        If moBaseBook.BookProp.IsReadOnly = False Then forClient_createClientCache()   '为提高客户端效率,将用到的东西缓存在客户端
        ' Cached after every server-side change above so a postback restores exactly this state.
        SaveBookToSession(Me, moBaseBook) '将moBaseBook序列化到session,实现缓存

        ' ESBook_load uses this key to pick the book out of the session bookDatas table.
        Me.ViewState("thisBookKey") = moBaseBook.BookProp.kk '在viewstate中保存此book主键，便于页面刷新后查找内存的缓存
        forClient_setActiveBookAtt()
        '====end

        Dim sCurSheet As String = ""
        Dim iCurSheet As Integer
        ' A non-numeric txtCurSheet leaves the second WorkBook_init argument empty.
        If Integer.TryParse(Me.txtCurSheet.Value, iCurSheet) Then sCurSheet = iCurSheet.ToString()
        Dim s1 As String = "<script type='text/javascript' language='javascript'>"
        ' PanelTotal holds one panel per sheet, hidden sheets included, so this count is the total
        ' sheet count.
        s1 = s1 + " WorkBook_init(" & Me.PanelTotal.Controls.Count & "," & sCurSheet & ");"
        s1 = s1 + "</script>"
        ClientScript.RegisterStartupScript(Me.GetType(), "test", s1)

        ' The stylesheet file name is escaped twice: once as a JavaScript string for
        ' createStyleSheet, and once as an HTML attribute inside a JavaScript string for the
        ' jQuery link tag.
        Dim sPath As String = Me.hidCssFile1.Value
        Dim sPathJs As String = HttpUtility.JavaScriptStringEncode(sPath)
        Dim sPathAttr As String = HttpUtility.JavaScriptStringEncode(HttpUtility.HtmlAttributeEncode(sPath))
        s1 = "<script type='text/javascript' language='javascript'>"
        ' createStyleSheet exists only in older Internet Explorer; other browsers get a link
        ' element appended to head.
        s1 += "" & "(document.createStyleSheet)" & " ? document.createStyleSheet(""../tmpStyles/" & sPathJs & """) : jQuery('<link rel=""stylesheet"" type=""text/css"" href=""../tmpStyles/" & sPathAttr & """ />').appendTo('head');"
        s1 = s1 + "</script>"
        Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "css", s1)

        ' The whole menu and settings script, including the CTI block, is emitted only when at
        ' least one menu entry exists.
        If m_oBook.maMenus.Count > 0 Then
            s1 = "<script type='text/javascript' language='javascript'>"
            ' Both menu tables are serialized with toJson and evaluated on the client into
            ' thisMenu and thisRuleMenu.
            s1 += "var thisMenu=eval(""" & "(" & toJson(m_oBook.maMenus, True) & ")""" & ");" & " var thisRuleMenu=eval(""" & "(" & toJson(m_oBook.maRuleMenus, True) & ")""" & ")" & ";"

            ' Books opened with flag Q send an empty sRcid_main; any other flag sends the encoded
            ' RcId.
            If moBaseBook.BookProp.Flag = "Q" Then
                s1 += "var sRcid_main = '';"
            Else
                s1 += "var sRcid_main = '" + HttpUtility.JavaScriptStringEncode(moBaseBook.BookProp.RcId) + "';"
            End If
            s1 += "var sFormFlag = '" + HttpUtility.JavaScriptStringEncode(moBaseBook.BookProp.Flag) + "';"
            s1 += "var sKK = '" + HttpUtility.JavaScriptStringEncode(moBaseBook.BookProp.kk) + "';"
            s1 += "var sRtid_main = '" + HttpUtility.JavaScriptStringEncode(moBaseBook.BookProp.RtId) + "';"
            s1 += "var sExportExcelTitle = '" & mRm.GetString("S00363") & "';" '导出到Excel表格
            s1 += "var sDisplayZeros = '" & PubWeb.GetWorkBookOptions(moBaseBook.moOptions, "view/window", "DisplayZeros") & "';"
            s1 += " var isDisableExcelExport;"
            ' isDisableExcelExport is set to true only for editable books and stays undefined for
            ' read-only ones.
            If moBaseBook.BookProp.IsReadOnly = False Then
                s1 += " isDisableExcelExport=true;"
            End If

            Dim bUseCallCenter As String
            ' The CTI block runs only when cti_enabled is exactly the string "True" and a config
            ' file name is set.
            bUseCallCenter = publicCls.GetSettings("cti_enabled", "False")
            Dim sCTIConfigFile As String
            Dim sCTI As String
            Dim CtiAppName As String
            Dim CtiCallAppName As String
            Dim sCTIFjFields As String
            Dim sCTIWiDpFields As String
            Dim CtiRts As String
            Dim CtiCallFields As String
            Dim sCTIDPName As String
            Dim oConfig As Object

            '============begin============
            sCTIConfigFile = publicCls.GetSettings("cti_appConfig", "")
            sCTI = String.Empty
            CtiAppName = String.Empty
            CtiCallAppName = String.Empty
            sCTIFjFields = String.Empty
            CtiRts = String.Empty
            CtiCallFields = String.Empty
            sCTIWiDpFields = String.Empty
            sCTIDPName = String.Empty


            If bUseCallCenter = "True" And sCTIConfigFile <> String.Empty Then
                ' The config path is resolved against the application root.
                oConfig = GetAppConfigXml(Page.Server.MapPath("~") & "\" & sCTIConfigFile)
                If Not oConfig Is Nothing Then
                    ' GetCtiConfigFromXml fills the CTI strings through its ByRef arguments; with
                    ' no config CtiRts stays empty and nothing is emitted.
                    GetCtiConfigFromXml(oConfig, thisConn.loginAppName, thisConn.m_state.db, CtiAppName, CtiCallAppName, CtiRts, CtiCallFields)
                End If
                If CtiRts <> "" Then
                    ' The position of RtNo in the comma list CtiRts selects the matching comma
                    ' entry of CtiCallFields, whose pipe-separated parts are a cell address, a
                    ' table id, a second cell address and an rc id; e.g. CtiRts "5,7" and RtNo 7
                    ' give position 1, so the second entry "B3|2|C4|9" is used.
                    Dim lPos As Long = Array.IndexOf(CtiRts.Split(","), moBaseBook.BookProp.RtNo)
                    If lPos <> -1 Then
                        Dim oP1 As New xlRng
                        Dim oP2 As New xlRng
                        Dim sTableId As String = 1
                        Dim sRcId As String = 1
                        ' CellInterpreter receives the first address with oP1.r1 and oP1.c1 to
                        ' hold its row and column; the next call does the same for the third part
                        ' with oP2.
                        CellInterpreter(CtiCallFields.Split(",")(lPos).Split("|")(0), oP1.r1, oP1.c1)
                        CellInterpreter(CtiCallFields.Split(",")(lPos).Split("|")(2), oP2.r1, oP2.c1)
                        sTableId = CtiCallFields.Split(",")(lPos).Split("|")(1)
                        sRcId = CtiCallFields.Split(",")(lPos).Split("|")(3)
                        ' The call is guarded with typeof so pages without IncludeObject loaded do
                        ' not raise a script error.
                        s1 += " if (typeof(IncludeObject) != 'undefined') IncludeObject(" & sTableId & "," & oP1.r1 & "," & oP1.c1 & "," & sRcId & "," & oP2.r1 & "," & oP2.c1 & ",'" & CtiAppName & "',0);"
                    End If
                End If
            End If
            '============end============

            s1 += "</script>"
            Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "menu", s1)

        End If
    End Sub


#Region "插入行列"
    ''' <summary>
    ''' One handler serves all four buttons; the sender's id chooses the axis (row or column) and
    ''' the direction, +1 to insert and -1 to delete.
    ''' </summary>
    Private Sub insertRow(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInsertCol.ServerClick, btnInsertRow.ServerClick, btnDelRow.ServerClick, btnDelCol.ServerClick
        If Session("conn") Is Nothing Then
            errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
            mbEnd = True
            Exit Sub
        End If
        ' Page_Load normally restores the book on postback already; the flag check avoids a second
        ' load.
        If Not Me.mbLoadedBook Then ESBook_load()
        Dim insertAt As String = ""
        Dim incr As Integer = 1
        Dim startRC As Long
        ' Rows use the current row from hidCurR, columns the current column from hidCurC.
        If sender.id = "btnInsertRow" Or sender.id = "btnDelRow" Then
            insertAt = "r"
            startRC = hidCurR.Value
            incr = IIf(sender.id = "btnInsertRow", 1, -1)
        Else
            insertAt = "c"
            startRC = hidCurC.Value
            incr = IIf(sender.id = "btnInsertCol", 1, -1)
        End If
        Dim delNum As Long
        ' The count comes from hidNumIns for insert buttons and hidNumDel for delete buttons.
        If sender.id.ToString.IndexOf("Insert") >= 0 Then
            delNum = hidNumIns.Value
        ElseIf sender.id.ToString.IndexOf("Del") >= 0 Then
            delNum = hidNumDel.Value
        End If

        ' Deletion is refused, with a message, when the range touches a protected table;
        ' insertions skip this check.
        If incr = -1 Then
            Dim errMsg As String = String.Empty
            If Not canDelRC(insertAt, startRC, delNum, errMsg) Then
                errWindow.errDebug(Me, 358, errMsg, True)
                Exit Sub
            End If
        End If

        If incr = 1 Then
            ' The current sheet is zero-based in txtCurSheet while the sh attribute is one-based,
            ' so "+ 1" adds numerically before concatenation, e.g. "0" becomes sh='1'; the query
            ' finds the f node whose r1..r2 and c1..c2 rectangle contains the current cell.
            Dim node As XmlElement = moBaseBook.moTsNode.SelectSingleNode("t/f[@sh='" & txtCurSheet.Value + 1 & "' and @r1<=" & CLng(hidCurR.Value) & " and " & CLng(hidCurR.Value) & "<=@r2 and @c1<=" & CLng(hidCurC.Value) & " and " & CLng(hidCurC.Value) & "<=@c2 ]")
            ' Inserting outside any region does nothing.
            If node Is Nothing Then Exit Sub
            Dim gridNode As XmlElement = node.ParentNode
            If insertAt Is Nothing OrElse insertAt.Length = 0 Then
                insertAt = "r"
                If gridNode.GetAttribute("s") = 3 Then
                    insertAt = "c"
                ElseIf gridNode.GetAttribute("s") = 4 AndAlso node.GetAttribute("hm") = "2" Then  '0是实体表活动单元格，2是模版表活动单元格, 4可写单元格
                    insertAt = "c"
                End If
            End If

            ' A start strictly inside the region moves back by one, e.g. with r1=3 and r2=8 a
            ' start of 5 becomes 4, while 3 or 8 stay unchanged.
            If startRC > CDbl(node.GetAttribute(insertAt & "1")) AndAlso startRC < CDbl(node.GetAttribute(insertAt & "2")) Then
                startRC = startRC - 1
            End If

            ' The region's parent t element is the grid that expandForm grows.
            moBaseBook.expandForm(insertAt, delNum, startRC, gridNode, True, False)
        Else
            ' Deletion passes the current sheet and cell along with the axis, count and start.
            moBaseBook.delRC(insertAt, delNum, startRC, Nothing, txtCurSheet.Value, hidCurR.Value, hidCurC.Value)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Checks the deletion range start to start + delNum - 1 against tables on the current sheet:
    ''' row deletion looks at RegionTab tables, column deletion at CellTab tables, and a table
    ''' matches when its extent on that axis contains the range's start or end; e.g. deleting 3 rows
    ''' from row 4 covers 4..6, so a table with r1=6 and r2=10 blocks it.
    ''' </summary>
    Private Function canDelRC(ByVal insertAt As String, ByVal baseRC As Long, ByVal delNum As Long, ByRef errMsg As String) As Boolean
        Dim delStartRC As Long
        Dim delEndRC As Long
        delStartRC = baseRC
        delEndRC = baseRC + delNum - 1
        Dim node As XmlElement = moBaseBook.moTsNode.SelectSingleNode("t[@sh=" & txtCurSheet.Value + 1 _
                                                                    & " and @s=" & IIf(insertAt = "r", ESCore11.CESEnum_TabStyle.RegionTab, ESCore11.CESEnum_TabStyle.CellTab) & " and (" _
                                                                    & "(" & "@" & insertAt & "1<=" & delStartRC & " and " & delStartRC & "<=@" & insertAt & "2) or " _
                                                                        & "(" & "@" & insertAt & "1<=" & delEndRC & " and " & delEndRC & "<=@" & insertAt & "2)) ]")

        If Not node Is Nothing Then
            If insertAt = "r" Then
                ' The message names the blocking table through its n attribute.
                errMsg = rmFunc(mRm.GetString("S00505"), node.GetAttribute("n"))
            Else
                errMsg = rmFunc(mRm.GetString("S00506"), node.GetAttribute("n"))
            End If
            Return False
        End If
        Return True
    End Function

#Region "ESBook_new"
    ''' <summary>
    ''' Creates the book from the query string and the one-shot session values, then clears those
    ''' session values whether or not creation succeeded.
    ''' </summary>
    Private Function ESBook_new() As Boolean
        m_oBook = New WebBook(thisConn, thisConn.conn)

        Dim book As New BookProp(True, "", "", "")
        SetBookPropFmRequest_(book)

        ESBook_new = True
        ' Any non-empty showErr value is converted to Boolean; when True the error dialog is
        ' suppressed but failure is still returned.
        Dim bShowErr As Boolean = IIf(Request.QueryString("showErr") Is Nothing OrElse Request.QueryString("showErr") = "", False, Request.QueryString("showErr"))

        ' The last report reference, last kk and transfer parameters from the session are handed
        ' to NewBook.
        moBaseBook = m_oBook.NewBook(book, 0, Session("lastRepref"), Session("lastKK"), Session("TransPara"))

        ' On error the book is checked back in when an object was still returned, so it does not
        ' stay checked out.
        If m_oBook.errNumber <> 0 Then
            ESBook_new = False
            If Not bShowErr Then errWindow.errDebug(Me, m_oBook.errNumber, m_oBook.errDesc, True)
            '发生错误时,checkin
            If Not moBaseBook Is Nothing Then ESVbPub.checkInBook(thisConn, book, True)
        End If

        ' The previous page's values are consumed here so a refresh does not reuse them.
        If Not Session("lastRepref") Is Nothing Then Session("lastRepref") = Nothing

        ' Drops the previous book's cached data from the session bookDatas table before forgetting
        ' its key.
        If Not Session("lastKK") Is Nothing Then
            Dim htBookDatas As Collections.Hashtable
            htBookDatas = Me.Page.Session("bookDatas")
            If Not htBookDatas Is Nothing AndAlso htBookDatas.Count > 0 AndAlso htBookDatas.ContainsKey(Session("lastKK")) Then
                Call DoRemoveBookDataFromSession(Me, htBookDatas, Session("lastKK"))
            End If
            Session("lastKK") = Nothing
        End If
        If Not Session("TransPara") Is Nothing Then Session("TransPara") = Nothing

    End Function

    ''' <summary>
    ''' Copies the query string into book properties; the read-only flag follows a fixed precedence,
    ''' first match wins.
    ''' </summary>
    Private Sub SetBookPropFmRequest_(ByRef book As BookProp)
        book.RtId = IIf(Request.QueryString("repref") Is Nothing, "", Request.QueryString("repref"))
        book.RcId = IIf(Request.QueryString("rcId") Is Nothing, "", Request.QueryString("rcId"))
        book.WiId = IIf(Request.QueryString("wiId") Is Nothing, "", Request.QueryString("wiId"))
        book.Flag = Request.QueryString("flag")
        ' The raw query string is kept whole and later reused to build the save URL.
        book.Para = Request.ServerVariables("QUERY_STRING")
        book.AepUrl = IIf(Request.QueryString("aepUrl") Is Nothing, "", Request.QueryString("aepUrl"))
        ' The isLink query value alone is not enough: it counts only when the session isLink
        ' marker is set and true, and that marker is consumed on use.
        book.IsLink = IIf(Request.QueryString("isLink") Is Nothing, False, True)
        If book.IsLink Then
            If Session("isLink") Is Nothing OrElse Not Session("isLink") Then
                book.IsLink = False
            Else
                Session("isLink") = Nothing
            End If
        End If

        ' hasTransData is considered only for linked books and is True only for the value "1".
        If book.IsLink Then
            book.hasTransData = False
            If Not Request.QueryString("hasTransData") Is Nothing AndAlso Request.QueryString("hasTransData") = "1" Then
                book.hasTransData = True
            End If
        End If

        ' Precedence: a session dowi marker on a non-linked book makes it editable; otherwise a
        ' wiId, or flag R, makes it read-only; flag Q makes it editable; otherwise isReadOnly=1
        ' means read-only; with none of these it defaults to read-only.
        If Not book.IsLink And Not Session("dowi") Is Nothing Then
            book.IsReadOnly = False
        ElseIf book.WiId <> "" Then
            book.IsReadOnly = True
        ElseIf Not book.Flag Is Nothing AndAlso book.Flag = "R" Then
            book.IsReadOnly = True
        ElseIf Not book.Flag Is Nothing AndAlso book.Flag = "Q" Then
            book.IsReadOnly = False
        ElseIf Not Request.QueryString("isReadOnly") Is Nothing Then
            book.IsReadOnly = Request.QueryString("isReadOnly") = 1
        Else
            book.IsReadOnly = True
        End If
        ' tipDelay defaults to 5000 when the setting is missing.
        book.ForbidCopy = publicCls.GetSettings("noCopy", 0) <> 0
        book.TipDelay = CLng(publicCls.GetSettings("tipDelay", 5000))

        '用于判断通知表过来且留在当前页面
        If Not (Session("notice") Is Nothing) AndAlso Session("notice") = thisConn.m_state.server & "," & thisConn.m_state.db Then
            book.IsNotice = True
            Session("notice") = Nothing
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Adjusts the menu table after WebBook.dealMenu; the results are serialized later in
    ''' Page_PreRender.
    ''' </summary>
    Private Sub dealMenu()
        m_oBook.dealMenu(moBaseBook.BookProp)

        ' Query-only books pre-check every rule row and keep the ids in hidSelRules; Mid drops the
        ' leading comma, e.g. ",3,7" becomes "3,7".
        If moBaseBook.BookProp.QryOnly Then
            If GridRules.Items.Count > 0 Then
                Dim sRules As String = ""
                Dim item As DataGridItem
                For Each item In GridRules.Items
                    If Not item.FindControl("C") Is Nothing Then '加上判断，否则打印时就有问题。
                        CType(item.FindControl("C"), HtmlInputCheckBox).Checked = True
                        sRules = sRules & "," & CType(item.FindControl("hidId"), HtmlInputHidden).Value
                    End If
                Next
                hidSelRules.Value = Mid(sRules, 2)
            End If
        End If
        Dim bCanExcelExport As Boolean
        Dim bCanExcelPrint As Boolean
        ' bCanExcelExport starts False, so when exprotExlToLocal is off the export button is
        ' always disabled; when on, UserTmpAcl sets it for the current user and template.
        Dim bExprotExlToLocal As Boolean = publicCls.GetSettings("exprotExlToLocal", 0) <> 0
        If bExprotExlToLocal Then
            Dim acMgr As ESCore11.ESACMgr
            acMgr = New ESCore11.ESACMgrClass
            acMgr.connect(thisConn.m_state, Nothing)
            acMgr.UserTmpAcl(thisConn.m_state.userId, moBaseBook.BookProp.RtId, bCanExcelExport, bCanExcelPrint, False)
        End If
        ' The menu entry is overwritten if present and added otherwise, so the key ends up
        ' "disable" either way.
        If bCanExcelExport = False Then
            If m_oBook.maMenus.ContainsKey("tbtn_excel_export") Then
                m_oBook.maMenus("tbtn_excel_export") = "disable"
            Else
                m_oBook.maMenus.Add("tbtn_excel_export", "disable")
            End If
        End If

        ' Same overwrite-or-add pattern for the temporary save button.
        If moBaseBook.BookProp.bWiIsReadOnly Then
            If m_oBook.maMenus.ContainsKey("btnSaveTempWi") Then
                m_oBook.maMenus("btnSaveTempWi") = "disable"
            Else
                m_oBook.maMenus.Add("btnSaveTempWi", "disable")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Blocks copying at two levels: attributes on Form1 cancel context menu, selection, copy, cut
    ''' and key presses, and document-level script blocks do the same through window.event;
    ''' selection and key presses also move focus to the print toolbar button.
    ''' </summary>
    Public Sub forbidCopy()

        Dim attrColl As Web.UI.AttributeCollection
        attrColl = CType(FindControl("Form1"), HtmlForm).Attributes
        attrColl.Add("oncontextmenu", "event.preventDefault();")
        attrColl.Add("onselectstart", "event.preventDefault();toolbar1.items.get(""tbtn_print"").focus();")
        attrColl.Add("oncopy", "event.preventDefault();")
        attrColl.Add("oncut", "event.preventDefault();")
        attrColl.Add("onkeydown", "event.preventDefault();toolbar1.items.get(""tbtn_print"").focus();")
        attrColl = Nothing

        Dim s As String = ""
        s &= "<script type='text/javascript' language='javascript' FOR=document EVENT=oncontextmenu>"
        s &= " document_oncontextmenu()"
        s &= "</script>"
        s &= "<script type='text/javascript' id='clientEventHandlersJS' language='javascript'>"
        s &= "function document_oncontextmenu() {window.event.returnValue=false}"
        s &= "</script>"

        s &= "<script type='text/javascript' language='javascript' FOR=document EVENT=onselectstart>"
        s &= " document_onselectstart()"
        s &= "</script>"
        s &= "<script type='text/javascript' id='clientEventHandlersJS' language='javascript'>"
        s &= "function document_onselectstart() {toolbar1.items.get(""tbtn_print"").focus();window.event.returnValue = false}"
        s &= "</script>"

        s &= "<script type='text/javascript' language='javascript' FOR=document EVENT=onkeydown>"
        s &= " document_onkeydown()"
        s &= "</script>"
        s &= "<script type='text/javascript' id='clientEventHandlersJS' language='javascript'>"
        s &= "function document_onkeydown() {toolbar1.items.get(""tbtn_print"").focus();window.event.returnValue = false}"
        s &= "</script>"

        ' Registered as one startup script under the key nocopybody, so repeated calls in one
        ' request add it once.
        ClientScript.RegisterStartupScript(Me.GetType(), "nocopybody", s)
    End Sub

    ''' <summary>
    ''' Restores the cached book: the ViewState key selects the entry in the session bookDatas
    ''' table, which WebBook.loadFromSession turns back into a BaseBook.
    ''' </summary>
    Private Function ESBook_load() As Boolean
        Dim s As String
        s = Me.ViewState("thisBookKey")
        Dim bookDatas As Collections.Hashtable
        bookDatas = Session("bookDatas")
        m_oBook = New WebBook(thisConn, thisConn.conn)
        moBaseBook = m_oBook.loadFromSession(bookDatas(s))
        ' Setting the flag stops Page_Load and insertRow from loading again in the same request.
        Me.mbLoadedBook = True
    End Function
#Region "提前加载模板数据时创建css文件"
    '2009-8-12 创建客户端样式表
    Private Function createCssFile() As Boolean
        ' Old stylesheets are pruned before the current one is checked or written.
        deleteOldCssFile_(Server.MapPath("../tmpStyles"))
        '用kk与服务器上的其它css文件区别
        Dim fName As String = moBaseBook.BookProp.fn & ".css"
        ' PreRender reads this name to emit the stylesheet link.
        Me.hidCssFile1.Value = fName
        fName = Server.MapPath("../tmpStyles/" & fName)

        ' An existing file is reused as is; otherwise Application("WritingCssFiles"), which must
        ' already hold a Hashtable, acts as a cross-session lock keyed by the full path.
        If Not IO.File.Exists(fName) Then
            Dim bWaiting As Boolean = False
            '为避免用户同时打开仿真表生成css文件冲突，设置Application变量控制
            Application.Lock()
            ' The first request to add the path writes the file; later ones only wait.
            If CType(Application("WritingCssFiles"), Hashtable).ContainsKey(fName) = True Then
                bWaiting = True
            Else
                CType(Application("WritingCssFiles"), Hashtable).Add(fName, Now)
            End If
            Application.UnLock()
            ' Waiting requests poll once per second until the writer removes its entry, then
            ' return without writing.
            While bWaiting AndAlso CType(Application("WritingCssFiles"), Hashtable).ContainsKey(fName) = True '已有其它session在创建此css文件.
                System.Threading.Thread.Sleep(1000)
            End While
            If bWaiting Then Return True
        Else
            Return True
        End If


        ' Everything is written straight to the file; the Finally block always removes the lock
        ' entry, and deletes the file when writing did not complete, so a half-written stylesheet
        ' is never left behind.
        Dim sWriter As IO.StreamWriter = IO.File.CreateText(fName)
        Dim s As New System.Text.StringBuilder
        Dim bDone As Boolean = False

        Try
            Dim bookNode As XmlElement
            ' The book-level standard node supplies the font for the body rule.
            bookNode = moBaseBook.moBkRoot.FirstChild.SelectSingleNode("att").SelectSingleNode("standard")
            msFontName = bookNode.GetAttribute("fontname")
            msFontSize = "10"

            sWriter.WriteLine("* {font-size:9pt;}")
            sWriter.WriteLine("body {")
            sWriter.WriteLine("margin: 0px;")
            sWriter.WriteLine(vbTab & "padding: 0px;")
            sWriter.WriteLine("FONT-SIZE: " & msFontSize & "pt;")
            sWriter.WriteLine("font-family :" & msFontName & ";")
            sWriter.WriteLine("}")

            '取第0张表的表格样式
            Dim standardNode As XmlElement = Nothing
            Dim attRowsNode As XmlElement = Nothing
            Dim attColsNode As XmlElement = Nothing
            Dim gridCls As String = ""
            Dim rowCls As String = ""
            Dim cellCls As String = ""
            Dim rowHeightCls As String = ""
            Dim i As Integer = 0
            ' i counts every sheet element, empty ones included, so it lines up with
            ' moSheetInfo(i), Grid{i} and rulerTableV/H{i}.
            For Each gridNode As XmlElement In moBaseBook.moBkRoot
                If gridNode.ChildNodes.Count <> 0 Then
                    Dim shInfo As Hashtable = moBaseBook.moSheetInfo(i)
                    standardNode = gridNode.GetElementsByTagName("standard").Item(0)
                    gridCls = "#Grid" & i.ToString
                    sWriter.WriteLine(gridCls & " {")
                    sWriter.WriteLine(" font-size: " & standardNode.GetAttribute("fontsize") & "pt;")
                    sWriter.WriteLine(" font-family :" & standardNode.GetAttribute("fontname") & ";")
                    sWriter.WriteLine("}")

                    '创建默认行高的td样式,以避免将style添加到所有td上.
                    rowHeightCls = "." & GetCssClsHeightName(standardNode.GetAttribute("height"), True)
                    ' One class per sheet carries the default row height, so ordinary cells need
                    ' no inline height.
                    createCssFile_height_grid(sWriter, rowHeightCls, standardNode.GetAttribute("height"), True)

                    '创建隐藏行头时的行高的td样式.
                    If shInfo("DisplayHeader") Then
                        Dim colHeaderCls As String = "#rulerTableV" & i.ToString
                        Dim rowHeaderCls As String = "#rulerTableH" & i.ToString
                        createCssFile_height_grid(sWriter, rowHeightCls, standardNode.GetAttribute("height"), True)
                    End If

                    '创建非默认行高的tr的样式.
                    attRowsNode = gridNode.GetElementsByTagName("rows").Item(0)

                    ' Each rowheight element with a positive height gets a height class for its
                    ' rows plus a matching -div class; the inner loop writes these once per child
                    ' node of that element.
                    Dim otherHeightTrs As XmlNodeList = gridNode.SelectNodes("att/rows/rowheight[@height>0]")  ' 创建非默认行高的tr的样式. 
                    Dim otherHeightTr As XmlElement
                    For Each otherHeightTr In otherHeightTrs
                        Dim otherHeightTds As XmlElement
                        For Each otherHeightTds In otherHeightTr.ChildNodes '找到行上的第一个单元格
                            rowHeightCls = "." & GetCssClsHeightName(otherHeightTr.GetAttribute("height"), True)
                            createCssFile_height_tr(sWriter, rowHeightCls, otherHeightTr.GetAttribute("height")) '创建tr用于在表格格式和名称管理器中改变行高
                            If shInfo("DisplayHeader") Then createCssFile_height_tr(sWriter, rowHeightCls, otherHeightTr.GetAttribute("height"))  '创建隐藏行头时的行高
                        Next
                    Next
                End If

                i = i + 1
            Next

            '创建单元格类的css
            Dim xlNode As XmlElement = moBaseBook.moCssNode
            ' Cell classes come from the xl children of moCssNode; fonts and borders are lookup
            ' tables used by the helpers.
            If Not xlNode Is Nothing Then
                Dim fontsNode As XmlElement = xlNode.SelectSingleNode("fonts")
                Dim bordersNode As XmlElement = xlNode.SelectSingleNode("borders")

                For Each xlNodeNext As XmlElement In xlNode.ChildNodes    '每一个xl
                    ' Only xl elements produce classes; the fonts and borders siblings are
                    ' skipped.
                    If xlNodeNext.Name <> "xl" Then Continue For

                    Dim tdbuF = New System.Text.StringBuilder
                    ' Cell rule named after the xl id, including background and borders.
                    createCssFile_xlClass(tdbuF, xlNodeNext, bordersNode, fontsNode, True)  'the class of table cell
                    sWriter.WriteLine("." & xlNodeNext.GetAttribute("id") & tdbuF.ToString)


                    Dim divbuF = New System.Text.StringBuilder
                    ' Same id with a -div suffix for the inner div, without background and
                    ' borders.
                    createCssFile_xlClass(divbuF, xlNodeNext, bordersNode, fontsNode, False) 'the class of div for table cell
                    sWriter.WriteLine("." & xlNodeNext.GetAttribute("id") & "-div " & divbuF.ToString)

                Next
            End If

            ' Only reached when all rules were written; any exception leaves it False and the file
            ' is deleted in Finally.
            bDone = True
        Catch ex As Exception

        Finally
            sWriter.Flush()
            sWriter.Close()
            sWriter = Nothing
            If Not bDone Then IO.File.Delete(fName)
            Application.Lock()
            CType(Application("WritingCssFiles"), Hashtable).Remove(fName)
            Application.UnLock()
        End Try
    End Function

    ''' <summary>
    ''' Appends a complete "{ ... }" rule body for one xl node; every property carries !important so
    ''' it overrides the grid and row classes.
    ''' </summary>
    Private Function createCssFile_xlClass( _
         ByRef cssBld As System.Text.StringBuilder _
       , ByVal oXlNode As XmlElement _
       , ByVal oBordersNode As XmlElement _
       , ByVal oFontsNode As XmlElement _
       , ByVal isTd As Boolean _
    )

        Dim color = ""
        Dim border As String
        Dim font As String = ""
        cssBld.AppendLine(" {")

        ' Background and borders go only to the td variant.
        If isTd = True Then
            color = oXlNode.GetAttribute("color")
            If color <> "" Then cssBld.AppendLine("background-color:" & color & "!important;")

            border = oXlNode.GetAttribute("border")
            ' Without a border spec, top and left borders take the background color when one is
            ' set.
            If border.Trim <> "" Then
                createCssFile_borders(cssBld, border, oBordersNode, color)
            Else
                '为使隐藏行头时的单元格背景色正确，或行头列头的宽高赋成最小，所以此处增加。
                If color <> "" Then
                    cssBld.AppendLine("border-top:1pt solid " & color & "!important;")
                    cssBld.AppendLine("border-left:1pt solid " & color & "!important;")
                End If
            End If
        End If

        font = oXlNode.GetAttribute("fontid")
        ' The font is looked up by the fontid attribute; with no matching font node no font
        ' properties are written.
        Dim fontNode As XmlElement = oFontsNode.SelectSingleNode("font[@id='" & font & "']")
        If Not fontNode Is Nothing Then
            Dim fontName As String = fontNode.GetAttribute("name")
            If fontName <> "" Then cssBld.AppendLine("font-family:" & fontName & "!important;")
            Dim fontSize As String = fontNode.GetAttribute("size")
            If fontSize <> "" Then cssBld.AppendLine("font-size:" & fontSize & "!important;")

            Dim fontColor As String = fontNode.GetAttribute("color")
            If fontColor <> "" Then cssBld.AppendLine("color:" & fontColor & "!important;")

            Dim fntStyle As String = fontNode.GetAttribute("style")
            ' Style words are matched as substrings, so "bold italic" yields both bold and italic
            ' rules.
            If fntStyle <> "" Then
                If fntStyle.IndexOf("bold") >= 0 Then cssBld.AppendLine("font-weight:bold!important;")
                If fntStyle.IndexOf("italic") >= 0 Then cssBld.AppendLine("font-style:italic!important;")
                If fntStyle.IndexOf("underline") >= 0 Then cssBld.AppendLine("text-decoration:underline!important;")
            End If
        End If

        Dim sAlign As String
        ' The align attribute holds three comma-separated fields: horizontal, vertical, and a
        ' vertical-text flag; without the attribute all three are empty. E.g. "left,center,1"
        ' gives text-align left, vertical-align middle and vertical-ideographic flow. A present
        ' attribute must hold at least three fields.
        If Not oXlNode.Attributes.GetNamedItem("align") Is Nothing Then
            sAlign = oXlNode.GetAttribute("align")
        Else
            sAlign = ",,"
        End If
        Dim aryAlign() As String = sAlign.Split(",")
        Dim hAlign As String = aryAlign(0)
        Dim vAlign As String = aryAlign(1)
        Dim aw As String = aryAlign(2)
        If hAlign <> "" Then cssBld.AppendLine("text-align:" & hAlign & "!important;")
        ' The source value center is mapped to the CSS value middle.
        If vAlign = "center" Then vAlign = "middle"
        If vAlign <> "" Then cssBld.AppendLine("vertical-align:" & vAlign & "!important;")
        If aw = "1" Then
            cssBld.AppendLine("layout-flow : vertical-ideographic!important;")
        End If

        '添加换行样式
        If Not oXlNode.Attributes.GetNamedItem("aw") Is Nothing Then
            cssBld.AppendLine("white-space:normal!important;")
            cssBld.AppendLine("word-wrap : break-word!important;")
        End If
        cssBld.AppendLine("}")
    End Function

    ''' <summary>
    ''' Writes a single class whose height is v converted from points by Pt2Px.
    ''' </summary>
    Private Sub createCssFile_height_grid(ByRef sw As IO.StreamWriter, ByVal clsName As String, ByVal v As String, Optional ByVal applyToAllTr As Boolean = False)
        sw.WriteLine(clsName & " {")
        sw.WriteLine(" height: " & Pt2Px(v) & "px;")
        sw.WriteLine("}")
    End Sub

    ''' <summary>
    ''' Writes the height class and a -div companion that clips content to the same height, so the
    ''' row header number stays inside a row of non-default height.
    ''' </summary>
    Private Sub createCssFile_height_tr(ByRef sw As IO.StreamWriter, ByVal clsName As String, ByVal v As String, Optional ByVal applyToAllTr As Boolean = False)
        sw.WriteLine(clsName & " {")
        sw.WriteLine(" height: " & Pt2Px(v) & "px;")
        sw.WriteLine("}")
        sw.WriteLine(clsName & "-div {")

        sw.WriteLine(" overflow:hidden;")
        sw.WriteLine(" display:inline-block;")
        sw.WriteLine(" max-height: " & Pt2Px(v) & "px;")
        ' Properties prefixed with an underscore are read only by older Internet Explorer; this
        ' expression emulates max-height there.
        sw.WriteLine(" _height: expression(this.scrollHeight  > " & Pt2Px(v) & " ?  '" & Pt2Px(v) & "px': 'auto');")

        sw.WriteLine("}")
    End Sub
    ''' <summary>
    ''' The border attribute lists up to four space-separated border ids in the order top, bottom,
    ''' left, right, and "0" means no line; e.g. "0 5 0 5" with background #FFF gives top and left
    ''' 1px solid #FFF and bottom and right from border node 5.
    ''' </summary>
    Private Sub createCssFile_borders(ByRef cssBld As System.Text.StringBuilder, ByVal border As String, ByVal oBordersNode As XmlElement, ByVal bgColor As String)

        Dim borders = border.Split(" ")
        Dim orders() As String = {"border-top", "border-bottom", "border-left", "border-right"}
        Dim i As Integer
        For i = 0 To UBound(borders)
            If borders(i) <> "0" Then
                Dim borderNode As XmlElement = oBordersNode.SelectSingleNode("border[@id='" & borders(i) & "']")
                Dim color As String
                ' A border node without color is drawn black.
                If borderNode.Attributes.GetNamedItem("color") Is Nothing Then
                    color = "black"
                Else
                    color = borderNode.GetAttribute("color")
                End If

                Dim weight As String = borderNode.GetAttribute("weight")
                ' Weight values map to widths: 2 to 1px, -4138 to 2px, 4 to 3px, and anything else
                ' to 1px.
                If weight = 2 Then
                    weight = "1px"
                ElseIf weight = -4138 Then
                    weight = "2px"
                ElseIf weight = 4 Then
                    weight = "3px"
                Else
                    weight = "1px"
                End If

                Dim style As String = borderNode.GetAttribute("style")
                ' Dash variants all become dashed; single, none and unknown styles become solid.
                Select Case style
                    Case CStr(CESEnum_BorderLineStyle.BorderLineStyle_Single)
                        style = "solid"
                    Case CStr(CESEnum_BorderLineStyle.BorderLineStyle_Dash), CStr(CESEnum_BorderLineStyle.BorderLineStyle_DashDot), CStr(CESEnum_BorderLineStyle.BorderLineStyle_DashDotDot), CStr(CESEnum_BorderLineStyle.BorderLineStyle_SlantDashDot)
                        style = "dashed"
                    Case CStr(CESEnum_BorderLineStyle.BorderLineStyle_Double)
                        style = "double"
                    Case CStr(CESEnum_BorderLineStyle.BorderLineStyle_Dot)
                        style = "dotted"
                    Case Else
                        style = "solid" 'CESEnum_BorderLineStyle.BorderLineStyle_None或未定义
                End Select

                cssBld.AppendLine(orders(i) & ": " & weight & " " & style & " " & color & "!important;")
            Else 'No borderline
                '原来border为0时去掉了底边线.要设置他的边线和背景色一致,否则底下会有一条橙色的线.
                If bgColor <> "" Then
                    '只需将顶边、左边设置为背景色，预防跟其它边的border冲突
                    If i = 0 Or i = 2 Then
                        cssBld.AppendLine(orders(i) & ": " & "1px solid " & bgColor & "!important;")
                    End If
                End If
            End If
        Next
    End Sub

#End Region

#Region "创建表格"
    ''' <summary>
    ''' Builds the sheet tab strip and one empty panel per sheet; nothing is built without a
    ''' template root, and XML errors are reported with their line number.
    ''' </summary>
    Public Sub createWindow()
        If moBaseBook.moTpRoot Is Nothing Then Exit Sub '不存在“权限”时

        Dim maxBtnNo As Integer
        Dim gridNo As Integer
        Dim SNode As XmlElement
        Dim strMsg As String

        '1 创建基本属性的布局内容
        PanelTotal.Controls.Clear()
        trSheets.Controls.Clear()

        '2 加载sheets信息
        strMsg = ""
        Try
            ' maxBtnNo is the position of the last visible tab, so visible sheets count minus one.
            maxBtnNo = moBaseBook.moBkRoot.SelectNodes("sh[not(@hide)]").Count - 1
            createWindow_newSheetsPosBtn(trSheetsPos, maxBtnNo) ' 增加sheets滚动的控制Botton

            gridNo = -1
            ' Sheets are fetched by their one-based i attribute; each index from 1 to the child
            ' count must exist.
            For i As Integer = 0 To moBaseBook.moBkRoot.ChildNodes.Count - 1
                Dim SheetInfoNo As Integer = i
                SNode = moBaseBook.moBkRoot.SelectSingleNode("sh[@i=" & (i + 1) & "]")
                ' A missing hide attribute or a value of 0 means visible; only visible sheets
                ' advance gridNo and get a tab.
                If SNode.Attributes.GetNamedItem("hide") Is Nothing OrElse SNode.GetAttribute("hide") = 0 Then
                    gridNo += 1
                    ' On the first request the first visible sheet becomes current; e.g. with
                    ' sheet 1 hidden and sheet 2 visible, txtCurSheet becomes "1" and txtCurBtn
                    ' "0".
                    If txtCurSheet.Value = "" Then
                        txtCurSheet.Value = SheetInfoNo
                        txtCurBtn.Value = gridNo
                    End If

                    ' The zero-based sheet index goes to the helper's gridNo parameter (used in
                    ' clkSheet) and the visible tab position to its no parameter (compared with
                    ' txtCurBtn and maxBtnNo).
                    createWindow_newSheetsBtn(SNode, CType(Application("waBgColor"), String), trSheets, SheetInfoNo, gridNo, maxBtnNo)
                End If
                '3 加载sheet信息
                createWindow_newSheet(SNode, SheetInfoNo, gridNo)

            Next
            createWindow_createTmpPic()
        Catch ex As XmlException
            errWindow.errDebug(Me, ex.LineNumber, ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the four scroll cells (first, left, right, last); left and right pass the last tab
    ''' position to clkSheetPos.
    ''' </summary>
    Private Sub createWindow_newSheetsPosBtn(ByRef tr As Web.UI.HtmlControls.HtmlTableRow, ByVal maxNo As Integer)
        tr.Cells.Clear()
        Dim td As Web.UI.HtmlControls.HtmlTableCell
        td = New Web.UI.HtmlControls.HtmlTableCell
        With td
            .InnerHtml = "<img src='../images/sheet_left_begin.gif' style='width:15px; height:15px' border='0' onmouseover=javascript:this.src='../images/sheet_left_begin_blue.gif' onmouseout=javascript:this.src='../images/sheet_left_begin.gif' >"
            .Attributes.Add("style", "border-bottom: 1px solid black;cursor:pointer;")
            .Attributes.Add("language", "javascript")
            .Attributes.Add("onclick", "javascript:clkSheetPos('begin');")
        End With
        tr.Cells.Add(td)

        td = New Web.UI.HtmlControls.HtmlTableCell
        With td
            .InnerHtml = "<img src='../images/sheet_left.gif' style='width:15px; height:15px' border='0' onmouseover=javascript:this.src='../images/sheet_left_blue.gif' onmouseout=javascript:this.src='../images/sheet_left.gif' >"
            .Attributes.Add("style", "border-bottom: 1px solid black;cursor:pointer;")
            .Attributes.Add("language", "javascript")
            .Attributes.Add("onclick", "javascript:clkSheetPos('left'," & maxNo & ");")
        End With
        tr.Cells.Add(td)

        td = New Web.UI.HtmlControls.HtmlTableCell
        With td
            .InnerHtml = "<img src='../images/sheet_right.gif' style='width:15px; height:15px' border='0' onmouseover=javascript:this.src='../images/sheet_right_blue.gif' onmouseout=javascript:this.src='../images/sheet_right.gif' >"
            .Attributes.Add("style", "border-bottom: 1px solid black;cursor:pointer;")
            .Attributes.Add("language", "javascript")
            .Attributes.Add("onclick", "javascript:clkSheetPos('right'," & maxNo & ");")
        End With
        tr.Cells.Add(td)

        td = New Web.UI.HtmlControls.HtmlTableCell
        With td
            .InnerHtml = "<img src='../images/sheet_right_end.gif' style='width:15px; height:15px' border='0' onmouseover=javascript:this.src='../images/sheet_right_end_blue.gif' onmouseout=javascript:this.src='../images/sheet_right_end.gif' >"
            .Attributes.Add("style", "border-bottom: 1px solid black;cursor:pointer;")
            .Attributes.Add("language", "javascript")
            .Attributes.Add("onclick", "javascript:clkSheetPos('end');")
        End With
        tr.Cells.Add(td)

        tr.Attributes.Add("style", " left:0px;top:0px;z-index:1;")
    End Sub

    ''' <summary>
    ''' Adds one tab to the strip: a leading edge cell for the first tab only, a name cell, a
    ''' trailing edge cell, and after the last tab a filler cell; edge images depend on which tab is
    ''' current.
    ''' </summary>
    Private Sub createWindow_newSheetsBtn(ByVal SNode As XmlElement, _
                                          ByVal fontColor As String, _
                                          ByRef tr As Web.UI.HtmlControls.HtmlTableRow, _
                                          ByVal gridNo As Integer, _
                                          ByVal no As Integer, _
                                          ByVal maxNo As Integer)

        Dim sheetName As String
        Dim td As Web.UI.HtmlControls.HtmlTableCell
        sheetName = CType(SNode.Attributes("n").Value, String).Trim

        ' txtCurBtn must hold an integer here, set in createWindow on the first request or posted
        ' back later.
        Dim curSheetBtn As Integer = CInt(txtCurBtn.Value)
        ' An empty row means this is the first tab, which alone gets a left edge cell.
        If tr.Controls.Count = 0 Then
            td = New Web.UI.HtmlControls.HtmlTableCell
            td.Width = "8px"
            If no = curSheetBtn Then
                td.InnerHtml = "<img src='../images/1.gif' border='0'>"
                td.Attributes.Add("style", "border-top: 1px solid white;")
            Else
                td.InnerHtml = "<img src='../images/5.gif' border='0'>"
                td.Attributes.Add("style", "border-top: 1px solid black;")
            End If
            tr.Cells.Add(td)
        End If
        td = New Web.UI.HtmlControls.HtmlTableCell
        With td
            .Align = "Center"
            .NoWrap = True
            ' A sheet named "_workflow" (any case) still gets a cell but it is hidden, so tab
            ' positions stay consistent.
            If sheetName.ToLower <> "_workflow" Then '为了隐藏工作流模板名禁止btn显示、隐藏
                .InnerText = CType(SNode.Attributes("n").Value, String).Trim
                ' Tab width is 15px per character of the trimmed name.
                .Width = .InnerText.Trim.Length * 15 & "px"
                .Attributes.Add("type", "text/javascript")
                .Attributes.Add("language", "javascript")
                .Attributes.Add("onclick", "javascript:clkSheet(" & gridNo & "," & maxNo & ");")
                If no = curSheetBtn Then
                    .BgColor = "white"
                    .Attributes.Add("style", "cursor:pointer;border-top: 1px solid white;border-bottom: 1px solid black;")
                Else
                    .BgColor = "#D4D0C8"
                    .Attributes.Add("style", "cursor:pointer;border-top: 1px solid black;border-bottom: 1px solid black;")
                End If
            Else
                td.Style.Add("display", "none")
            End If

        End With
        tr.Cells.Add(td)

        td = New Web.UI.HtmlControls.HtmlTableCell
        td.Width = "8px"
        ' The right edge image differs for the last tab and for the tab just before the current
        ' one; e.g. with tab 2 current, tab 1 gets 6.gif, tab 2 gets 2.gif, and a later tab gets
        ' 3.gif, or 4.gif if it is the last.
        If no <> maxNo Then
            If no = curSheetBtn Then

                td.InnerHtml = "<img src='../images/2.gif' border='0'>"
                td.Attributes.Add("style", "border-top: 1px solid white;")
            ElseIf no + 1 = curSheetBtn Then
                td.InnerHtml = "<img src='../images/6.gif' border='0'>"
                td.Attributes.Add("style", "border-top: 1px solid black;")
            Else
                td.InnerHtml = "<img src='../images/3.gif' border='0'>"
                td.Attributes.Add("style", "border-top: 1px solid black;")
            End If
        Else
            If no = curSheetBtn Then
                td.InnerHtml = "<img src='../images/7.gif' border='0'>"
                td.Attributes.Add("style", "border-top: 1px solid white;")
            Else
                td.InnerHtml = "<img src='../images/4.gif' border='0'>"
                td.Attributes.Add("style", "border-top: 1px solid black;")
            End If
        End If
        tr.Cells.Add(td)

        If no = maxNo Then
            td = New Web.UI.HtmlControls.HtmlTableCell
            td.BgColor = "#D4D0C8"
            td.Attributes.Add("class", "lastCell")
            td.NoWrap = True
            tr.Cells.Add(td)
        End If
    End Sub

    ''' <summary>
    ''' Adds Panel{no} for every sheet, hidden ones too, so later lookups by sheet index find their
    ''' panel; the btn attribute records its tab position.
    ''' </summary>
    Private Sub createWindow_newSheet(ByRef SNode As XmlElement, ByVal no As Integer, ByVal sheetBtnNo As Integer)
        ''创建sheet表的容器，并加入到表的集合中

        Dim pnlSheetMain As New Web.UI.WebControls.Panel
        With pnlSheetMain
            .ID = "Panel" & no.ToString
            .Attributes.Add("btn", sheetBtnNo)
        End With
        PanelTotal.Controls.Add(pnlSheetMain)

        ' Last column and row are start plus count minus one; e.g. r1=1 and rn=0 give 0, and such
        ' a sheet gets no Grid table.
        Dim iC1 As Long = CLng(SNode.GetAttribute("c1")) + CLng(SNode.GetAttribute("cn")) - 1
        Dim iR1 As Long = CLng(SNode.GetAttribute("r1")) + CLng(SNode.GetAttribute("rn")) - 1
        If iR1 = 0 Or iC1 = 0 Then Exit Sub
        createWindow_createTable(pnlSheetMain, no)
    End Sub

    ''' <summary>
    ''' Adds pnlEditorBarPanel{no} holding a one-row table whose only cell contains an input with
    ''' class editor.
    ''' </summary>
    Private Function createEditorBar(ByVal oPanel As Web.UI.WebControls.Panel, ByVal no As Integer)

        Dim panel As New Web.UI.WebControls.Panel
        With panel
            .ID = "pnlEditorBarPanel" & no.ToString
            .Attributes.Add("class", "editorBar")
        End With
        oPanel.Controls.Add(panel)

        Dim EditorBarTable As New Web.UI.HtmlControls.HtmlGenericControl("table")
        Dim editorBarTr As Web.UI.HtmlControls.HtmlGenericControl
        Dim editorBarInput As Web.UI.HtmlControls.HtmlGenericControl
        Dim editorBarInputTd As Web.UI.HtmlControls.HtmlGenericControl

        With EditorBarTable
            .ID = "tbEditorBarContainerTable" & no.ToString
            .Attributes.Add("CellSpacing", 0)
            .Attributes.Add("CellPadding", 0)
            .Style.Add("width", "100%")
        End With

        editorBarTr = New Web.UI.HtmlControls.HtmlGenericControl("tr")
        editorBarInput = New Web.UI.HtmlControls.HtmlGenericControl("input")
        editorBarInput.Attributes.Add("class", "editor")

        editorBarInputTd = New Web.UI.HtmlControls.HtmlGenericControl("td")
        editorBarInputTd.Controls.Add(editorBarInput)
        editorBarTr.Controls.Add(editorBarInputTd)
        EditorBarTable.Controls.Add(editorBarTr)
        panel.Controls.Add(EditorBarTable)
    End Function

    ''' <summary>
    ''' Adds PanelMain{no} with an empty Grid{no} table that createWindow_fillTable later fills; the
    ''' table class depends on DisplayGridline.
    ''' </summary>
    Private Function createWindow_createTable(ByVal oPanel As Web.UI.WebControls.Panel, ByVal no As Integer)

        Dim panel As New Web.UI.WebControls.Panel
        With panel
            .ID = "PanelMain" & no.ToString
            .Attributes.Add("class", "mainPanel")
        End With
        oPanel.Controls.Add(panel)

        Dim MainTable As New Web.UI.HtmlControls.HtmlGenericControl("table")
        With MainTable
            ' Rows are rebuilt on every render, so they are kept out of view state.
            .EnableViewState = False
            .ID = "Grid" & no.ToString
            .Attributes.Add("CellSpacing", 0)
            .Attributes.Add("CellPadding", 0)
            If moBaseBook.moSheetInfo(no).item("DisplayGridline") Then
                .Attributes.Add("class", cstMainTableClassName)
            Else
                .Attributes.Add("class", "SimpleResultTable2")
            End If
        End With
        panel.Controls.Add(MainTable)

    End Function

    ''' <summary>
    ''' Builds the column ruler from the grid's header row and the row ruler from rowsLoaded, so it
    ''' must run after createWindow_fillTable has filled the grid and stored rowsLoaded.
    ''' </summary>
    Private Sub createWindow_createRuler(ByVal oPanel As Web.UI.WebControls.Panel, ByVal no As Integer)
        '生成行头
        Dim MainTable As Web.UI.HtmlControls.HtmlGenericControl
        MainTable = oPanel.FindControl("Grid" & no.ToString)

        Dim gridTbody As Web.UI.HtmlControls.HtmlGenericControl
        ' The grid's first child is its header row, whose cells give the column count and widths.
        gridTbody = CType(MainTable.Controls(0), Web.UI.HtmlControls.HtmlGenericControl)

        Dim panel As New Web.UI.WebControls.Panel
        Dim rulerPanel_v As Web.UI.WebControls.Panel
        With panel
            .ID = "RulerPaneH" & no.ToString
            .Attributes.Add("class", "topPanel")
        End With
        oPanel.Controls.Add(panel)

        Dim RTable As New Web.UI.HtmlControls.HtmlGenericControl("table")
        panel.Controls.Add(RTable)
        With RTable
            .ID = "rulerTableH" & no.ToString
            .Attributes.Add("CellSpacing", 0)
            .Attributes.Add("CellPadding", 0)
            .Attributes.Add("class", cstHeadClassName)
        End With

        Dim thead As New Web.UI.HtmlControls.HtmlGenericControl("thead")
        RTable.Controls.Add(thead)

        Dim th As Web.UI.HtmlControls.HtmlGenericControl
        Dim tr As Web.UI.HtmlControls.HtmlGenericControl
        Dim colStyle As String = ""

        Dim otherHeight As String
        Dim cols As Integer = gridTbody.Controls.Count - 1
        Dim NodeInfo As ArrayList = CType(moBaseBook.ArrV.Item(no)(0), ArrayList)
        Dim colsHidden As Hashtable = CType(moBaseBook.m_oColsHidden.Item(no), Hashtable)
        Dim isHiddenCell As Boolean

        For i As Integer = 0 To cols
            '获取单元格样式
            isHiddenCell = colsHidden.ContainsKey(i)
            colStyle = CType(gridTbody.Controls(i), Web.UI.HtmlControls.HtmlGenericControl).Attributes.Item("style")
            If IsNothing(colStyle) Then colStyle = ""
            th = New Web.UI.HtmlControls.HtmlGenericControl("th")

            If isHiddenCell = True Then th.Attributes.Add("class", "xlHidden")
            ' Column 0 is the corner and has no letter; others get the letter from ColCombiner.
            If i > 0 Then th.InnerText = ColCombiner(i)
            If colStyle.Length > 0 Then th.Attributes.Add("style", colStyle)
            ' Column 1 forces the fixed 22px header height over any copied height.
            If i = 1 Then
                th.Style.Remove("height")
                th.Style.Add("height", cstHeaderHeight)
            End If
            ' Zero-width columns also lose their letter so it does not spill over.
            If isHiddenCell = True OrElse th.Style.Item("width") = "0pt" Then th.InnerText = ""

            th.Attributes.Add("name", "th")  '便于从名称管理器中获取相关信息
            th.Attributes.Add("x", 0)
            th.Attributes.Add("y", i)
            thead.Controls.Add(th)
        Next

        rulerPanel_v = New Web.UI.WebControls.Panel
        With rulerPanel_v
            .ID = "RulerPaneV" & no.ToString
            .Attributes.Add("class", "leftPanel")
        End With
        oPanel.Controls.Add(rulerPanel_v)

        Dim LTable As New Web.UI.HtmlControls.HtmlGenericControl("table")
        rulerPanel_v.Controls.Add(LTable)

        With LTable
            .ID = "rulerTableV" & no.ToString
            .Attributes.Add("CellSpacing", 0)
            .Attributes.Add("CellPadding", 0)
            .Attributes.Add("style", MainTable.Attributes("style"))
            .Attributes.Add("class", cstHeadClassName)
        End With

        ' Only rows actually rendered into the grid get row numbers.
        Dim rows As Integer = moBaseBook.moSheetInfo(no).item("rowsLoaded")

        Dim rowsHidden As Hashtable = CType(moBaseBook.m_oRowsHidden.Item(no), Hashtable)
        Dim rowsNotstd As Hashtable = CType(moBaseBook.m_oRowsNotstd.Item(no), Hashtable)
        Dim rowNotstd As Boolean

        Dim stdHeight As Double = CType(moBaseBook.m_oRowsStd.Item(no), Double)
        Dim isNotStdRow As Boolean
        Dim arr As ArrayList = CType(moBaseBook.ArrV.Item(no), ArrayList)

        otherHeight = ""
        For n As Integer = 0 To rows
            ' rowNotstd is True for rows listed in rowsHidden; isNotStdRow for rows with a
            ' non-standard height.
            rowNotstd = rowsHidden.ContainsKey(n)
            isNotStdRow = rowsNotstd.ContainsKey(n)
            tr = New Web.UI.HtmlControls.HtmlGenericControl("tr")
            LTable.Controls.Add(tr)

            th = New Web.UI.HtmlControls.HtmlGenericControl("th")

            ' Row 0 is the header row at a fixed 22px; other rows get xlHidden, their own height
            ' class with a clipping div, or the standard height class.
            If n = 0 Then
                tr.Style.Add("height", cstHeaderHeight)
                th.Style.Add("height", cstHeaderHeight)
            Else
                If rowNotstd Then
                    otherHeight = "xlHidden"
                ElseIf isNotStdRow Then
                    '非标准行高
                    otherHeight = GetCssClsHeightName(rowsNotstd(n), False)
                    th.InnerHtml = "<div class='" & otherHeight & "-div'>" & n & "</div>" '添加-div等为了使用临时缓存css实现行高自动增大 
                Else
                    otherHeight = GetCssClsHeightName(stdHeight, False)
                    th.InnerHtml = n
                End If
                tr.Attributes.Add("class", otherHeight)
                th.Attributes.Add("class", otherHeight)
                If n = 1 Then th.Style.Add("width", cstHeaderWidth)
            End If
            th.Attributes.Add("name", "th")
            th.Attributes.Add("x", n)
            th.Attributes.Add("y", 0)
            tr.Controls.Add(th)

        Next
    End Sub
    ''' <summary>
    ''' Fills the grid of every sheet whose isHide flag is not set, and adds rulers where
    ''' DisplayHeader is on.
    ''' </summary>
    Public Sub createWindow_fillTables()
        For iShtNo As Integer = 0 To moBaseBook.moSheetInfo.Count - 1
            Dim shInfo As Hashtable = CType(moBaseBook.moSheetInfo.Item(iShtNo), Hashtable)
            If shInfo.Item("isHide") Then Continue For
            Dim MainTable As Web.UI.HtmlControls.HtmlGenericControl

            '建立Grid Start 填写单元内容
            MainTable = CType((CType(PanelTotal.FindControl("Panel" & iShtNo.ToString), Web.UI.WebControls.Panel)).FindControl("Grid" & iShtNo.ToString), Web.UI.HtmlControls.HtmlGenericControl)
            Dim arr As ArrayList = CType(moBaseBook.ArrV.Item(iShtNo), ArrayList)
            createWindow_fillTable(arr, MainTable, shInfo, iShtNo)
            '是否显示行头
            If shInfo("DisplayHeader") Then
                createWindow_createRuler(CType(PanelTotal.FindControl("Panel" & iShtNo.ToString), Web.UI.WebControls.Panel), iShtNo)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Writes rows 0..rows and columns 0..cols inclusive into the grid; row 0 is a thead element
    ''' and column 0 holds th cells, so arrT needs rows+1 entries of cols+1 cells each.
    ''' </summary>
    Private Sub createWindow_fillTable(ByRef arrT As ArrayList, ByRef t As Web.UI.HtmlControls.HtmlGenericControl, ByRef shInfo As Hashtable, ByVal sheetNo As Integer)
        Dim oTHead As New Web.UI.HtmlControls.HtmlGenericControl("thead")
        Dim lc As ArrayList

        ' E.g. a cap of 200 on a 1000-row sheet renders 200 rows; a cap of 0 renders all 1000.
        Dim rows As Integer = Math.Min(mlLoadingMaxRows, shInfo("rows"))
        If rows <= 0 Then
            rows = shInfo("rows")
        End If
        ' rowsLoaded is read by createWindow_createRuler and sent to the client with the sheet
        ' info.
        appendProp(shInfo, "rowsLoaded", rows)

        Dim rowsHidden As Hashtable = CType(moBaseBook.m_oRowsHidden.Item(sheetNo), Hashtable)
        Dim rowsNotstd As Hashtable = CType(moBaseBook.m_oRowsNotstd.Item(sheetNo), Hashtable)
        Dim rowNotstd As Boolean
        Dim stdHeight As Integer = CType(moBaseBook.m_oRowsStd.Item(sheetNo), Integer)
        Dim isNotStdRow As Boolean
        Dim colsHidden As Hashtable = CType(moBaseBook.m_oColsHidden.Item(sheetNo), Hashtable)
        Dim otherHeight As String = ""
        For n As Integer = 0 To rows

            ' The first pass reuses the initial thead element for row 0; each later row gets its
            ' own tr.
            If n > 0 Then oTHead = New Web.UI.HtmlControls.HtmlGenericControl("tr")
            t.Controls.Add(oTHead)
            lc = CType(arrT.Item(n), ArrayList)
            rowNotstd = rowsHidden.ContainsKey(n)
            isNotStdRow = rowsNotstd.ContainsKey(n)
            For k As Integer = 0 To CInt(shInfo("cols"))
                Dim oCell As Hashtable
                Dim bSubT As Boolean
                Dim oTd As Web.UI.HtmlControls.HtmlGenericControl

                oCell = CType(lc.Item(k), Hashtable)

                ' Cells in the header row or column are th, every other cell td; x and y record
                ' the row and column index.
                oTd = New Web.UI.HtmlControls.HtmlGenericControl(IIf(n = 0 OrElse k = 0, "th", "td"))
                oTHead.Controls.Add(oTd)

                oTd.Attributes.Add("x", n)
                oTd.Attributes.Add("y", k)
                If n = 0 OrElse k = 0 Then
                    If n = 0 And k = 0 Then
                        If oCell.ContainsKey("width") Then
                            oTd.Style.Add("width", oCell.Item("width"))
                        End If

                        ' The corner cell is 22px high when headers are shown and 0pt otherwise,
                        ' in which case the whole header row is hidden.
                        oTd.Style.Add("height", IIf(CType(shInfo("DisplayHeader"), Boolean) = True, cstHeaderHeight, "0pt"))
                        If Not shInfo("DisplayHeader") Then
                            oTHead.Attributes.Add("class", "xlHidden")
                        End If

                    ElseIf n = 0 Then

                        oTd.Attributes.Add("name", "th")
                        If oCell.ContainsKey("width") Then
                            oTd.Style.Add("width", oCell.Item("width"))
                        End If

                    Else
                        ' Row header cells also set the row's height class: xlHidden for hidden
                        ' rows, otherwise a class from the row's own or the standard height.
                        If k = 0 Then
                            If rowNotstd Then
                                otherHeight = "xlHidden"
                            Else
                                If isNotStdRow Then
                                    otherHeight = GetCssClsHeightName(rowsNotstd.Item(n), False)
                                Else
                                    otherHeight = GetCssClsHeightName(stdHeight, False)
                                End If
                            End If
                            oTHead.Attributes.Add("class", otherHeight)
                            oTd.Attributes.Add("class", otherHeight)
                        End If
                    End If

                    ' With headers off, header cells get no content from setTd.
                    If Not shInfo("DisplayHeader") Then
                        Continue For
                    End If
                End If

                ' A cell is hidden when its row or its column is hidden.
                bSubT = rowNotstd OrElse colsHidden.ContainsKey(k)
                ' setTd's isNotStdRow parameter receives True for rows of standard height.
                setTd(oTd, oCell, t, sheetNo, n, k, arrT, bSubT, Not isNotStdRow, rowsHidden, rowsNotstd, stdHeight)
            Next

        Next
    End Sub

    ''' <summary>
    ''' Turns one cell hashtable into attributes and content: hidden cells keep only xlHidden and
    ''' auto, and visible cells get their class, merge and edit-style attributes and inner HTML.
    ''' </summary>
    Private Sub setTd( _
              ByRef td As Web.UI.HtmlControls.HtmlGenericControl _
            , ByRef oCell As Hashtable _
            , ByRef t As Web.UI.HtmlControls.HtmlGenericControl _
            , ByVal sheetNo As Integer _
            , ByVal r As Long _
            , ByVal c As Long _
            , ByRef arrT As ArrayList _
            , ByVal isHiddenCell As Boolean _
            , ByVal isNotStdRow As Boolean _
            , ByVal rowsHidden As Hashtable _
            , ByVal rowsNotstd As Hashtable _
            , ByVal stdHeight As Integer _
    )

        If isHiddenCell Then
            td.Attributes.Add("class", "xlHidden")
            If oCell.ContainsKey("auto") Then
                td.Attributes.Add("auto", oCell.Item("auto"))
            End If

        Else
            If oCell.ContainsKey("css") Then '使用css class设置css属性
                td.Attributes.Add("class", CType(oCell.Item("css"), String))
            End If
            Dim st As editStyle

            If oCell.ContainsKey("s") Then
                st = oCell.Item("s")
            Else
                ' Cells without an edit style are treated as cantEdit.
                st = editStyle.cantEdit
            End If

            If oCell.ContainsKey("mc") Then
                td.Attributes.Add("mc", oCell.Item("mc"))
            End If

            If oCell.ContainsKey("mr") Then
                td.Attributes.Add("mr", oCell.Item("mr"))
            End If

            If oCell.ContainsKey("auto") Then
                td.Attributes.Add("auto", oCell.Item("auto"))
            End If


            ' Edit styles DisplayNone and VisibitiHidden only hide the cell; hiddenV keeps spans
            ' and the style value; any other style gets full content.
            If st = editStyle.DisplayNone Then
                td.Style.Add("display", "none")
            ElseIf st = editStyle.VisibitiHidden Then
                td.Style.Add("visibility", "hidden")

            ElseIf st = editStyle.hiddenV Then
                If oCell.ContainsKey("rowSpan") Then
                    td.Attributes.Add("rowSpan", oCell.Item("rowSpan"))
                End If
                If oCell.ContainsKey("colSpan") Then
                    td.Attributes.Add("colSpan", oCell.Item("colSpan"))
                End If
                If oCell.ContainsKey("s") Then
                    td.Attributes.Add("s", oCell.Item("s"))
                End If
            Else
                ' The v value is written only for non-negative edit styles.
                If oCell.ContainsKey("v") AndAlso st >= 0 Then
                    td.Attributes.Add("v", oCell.Item("v"))
                End If
                ' Every attribute name listed in cell.moAtts is copied when the cell has it.
                For i As Integer = 0 To cell.moAtts.Length - 1
                    If oCell.ContainsKey(cell.moAtts(i)) Then
                        td.Attributes.Add(cell.moAtts(i), oCell.Item(cell.moAtts(i)))
                    End If
                Next

                Dim bt As Integer
                If oCell.ContainsKey("bt") Then
                    bt = oCell.Item("bt")

                Else
                    bt = CESEnum_BlockType.cell
                End If

                ' Block type picks the renderer: image, workbook link, URL link, or plain text by
                ' default.
                If bt = CESEnum_BlockType.img Then
                    td.InnerHtml = ExcelView.MakeImg(oCell, sheetNo, r, c, arrT, mRm, rowsHidden, rowsNotstd, stdHeight)
                ElseIf bt = CESEnum_BlockType.hrefworkbook Then
                    td.InnerHtml = ExcelView.MakeHref(oCell, Me)
                ElseIf bt = CESEnum_BlockType.hrefUrl Then
                    td.InnerHtml = ExcelView.MakeHrefForUrl(oCell, Me)
                Else
                    td.InnerHtml = ExcelView.MakeTxt(oCell, r, c, moBaseBook.BookProp.kk, isNotStdRow, rowsHidden, rowsNotstd, stdHeight)
                End If
            End If

        End If

    End Sub

    'bug2825:临时方案：打开生成的pdf路径，把工作表中没有的图片显示上去,用绝对路径显示图片
    Private Sub createWindow_createTmpPic()
        '显示pdf中的图片
        Try
            ' Overlays images listed under WebContent/pics with utype 1 onto their sheet's
            ' PanelMain as absolutely positioned panels; the image file is opened only to read its
            ' resolution, and errors are reported rather than thrown.
            Dim pnode As XmlElement
            pnode = moBaseBook.moTpRoot.SelectSingleNode("WebContent/pics")

            If pnode Is Nothing Then
                Return
            End If
            If pnode.HasChildNodes = False Then
                Return
            End If

            Dim pTotalNode As Web.UI.WebControls.Panel
            pTotalNode = FindControl("PanelTotal")
            If pTotalNode Is Nothing Then
                Return
            End If

            Dim sFileName As String
            Dim sWidth As String
            Dim sHeight As String
            Dim sLeft As String
            Dim [sTop] As String
            Dim sIsMove As String
            Dim sTemp As String
            Dim sDim As String
            Dim oImage As System.Drawing.Image
            Dim pnode_pic As XmlElement
            Dim p_top As Web.UI.WebControls.Panel
            Dim p_sub As Web.UI.WebControls.Panel
            Dim p_table As Web.UI.WebControls.Panel

            For Each pnode_pic In pnode.ChildNodes
                If pnode_pic.GetAttribute("utype") <> "1" Then
                    Continue For
                End If
                '图片坐标：114,410; 表名sheetd div:Panel3PanelMainGrid3; CSS名="sp2";
                sTemp = CInt(pnode_pic.GetAttribute("sh")) - 1
                p_table = CType(pTotalNode.FindControl("Panel" & sTemp), Web.UI.WebControls.Panel)
                If p_table Is Nothing Then Continue For
                p_top = CType(p_table.FindControl("PanelMain" & sTemp), Web.UI.WebControls.Panel)
                If p_top Is Nothing Then Continue For

                sFileName = Page.Server.MapPath("..") & "\chart\" & pnode_pic.GetAttribute("path")
                ' Images whose file is missing are skipped.
                If IO.File.Exists(sFileName) = True Then
                    oImage = System.Drawing.Image.FromFile(sFileName)
                Else
                    Continue For
                End If

                sLeft = pnode_pic.GetAttribute("l")
                [sTop] = pnode_pic.GetAttribute("t")
                sHeight = pnode_pic.GetAttribute("h")
                sWidth = pnode_pic.GetAttribute("w")

                Dim resolution_x As String
                Dim resolution_y As String
                If Not oImage Is Nothing Then
                    resolution_x = oImage.HorizontalResolution
                    resolution_y = oImage.VerticalResolution
                    oImage.Dispose()
                Else
                    resolution_x = 96
                    resolution_y = 96
                End If

                ' When the sheet shows headers, the image shifts down by 22px and right by 38px,
                ' converted to points, to clear the rulers.
                If moBaseBook.moTpRoot.SelectSingleNode("WebContent/bk/sh[@i='" & pnode_pic.GetAttribute("sh") & "']/att/standard").Attributes("header").Value = "1" Then
                    [sTop] = CDbl([sTop]) + Px2Pt(22) '有表头时图片位置下移(等于表头的高度)
                    sLeft = CDbl(sLeft) + Px2Pt(38) '有表头时图片位置右移(等于表头的宽度)
                End If

                '图片坐标上加偏移
                [sTop] = CDbl([sTop]) + Px2Pt(CInt(pnode_pic.GetAttribute("r")))
                sLeft = CDbl(sLeft) + Px2Pt(CInt(pnode_pic.GetAttribute("c")))

                ' Width and height in points become pixels at the image's own resolution, e.g.
                ' 72pt at 96 DPI gives 96px.
                sWidth = CDbl(sWidth) * CDbl(resolution_x) / 72
                sHeight = CDbl(sHeight) * CDbl(resolution_y) / 72

                sDim = "px"
                p_sub = New Web.UI.WebControls.Panel
                p_sub.Attributes.Add("style", "left:" & sLeft & "pt;top:" & [sTop] & "pt;" & "position:absolute;" & "z-index:4;")

                sFileName = "../chart/" & pnode_pic.GetAttribute("path")
                sIsMove = pnode_pic.GetAttribute("ismove")
                Dim l As Web.UI.WebControls.Label
                l = New Web.UI.WebControls.Label
                l.Text = "<img  src='" & sFileName & "'   height='" & sHeight & sDim & "' width='" & sWidth & sDim & "'/><br/>"
                p_sub.Controls.Add(l)
                p_top.Controls.Add(p_sub)

            Next
        Catch ex As Exception
            Dim Msg As String = "createWindow_createTmpPic"
            errWindow.errDebug(Me, Msg, ex.Message, True)
        End Try
    End Sub
#End Region

#Region "创建app rule DataGrid"
    ''' <summary>
    ''' RulesManul holds "ids|names" with comma-separated lists in matching order, e.g. "1,2|A,B"
    ''' gives rows (1,A) and (2,B); the names list needs at least as many entries as the ids.
    ''' </summary>
    Public Sub bindAppRulesGrid()
        If moBaseBook.BookProp.RulesManul.Length = 0 Then Exit Sub

        Dim aryId() As String
        Dim aryName() As String
        aryId = moBaseBook.BookProp.RulesManul.Split("|")(0).Split(",")
        aryName = moBaseBook.BookProp.RulesManul.Split("|")(1).Split(",")
        Dim dt As New DataTable
        Dim column As DataColumn
        column = New DataColumn("Id")
        dt.Columns.Add(column)
        column = New DataColumn("Name")
        dt.Columns.Add(column)

        Dim Row As DataRow
        For n As Integer = 0 To aryId.Length - 1
            Row = dt.NewRow
            Row("Id") = aryId(n)
            Row("Name") = aryName(n)
            dt.Rows.Add(Row)
        Next

        With GridRules
            .HeaderStyle.BackColor = System.Drawing.Color.FromName(Application("thBgColor"))
            .DataSource = dt
            ' On an HttpException the error is reported and binding is tried once more.
            Try
                .DataBind()
                .Attributes.Add("style", "margin-left:15px;border:1px;border-top:1px #666 solid;border-right:1px #666 solid;border-left:1px #666 solid;width:96%;")
            Catch ex As HttpException
                errWindow.errDebug(Me, ex.ErrorCode, ex.Message, True)
                .DataBind()
            End Try

            Dim item As DataGridItem
            Dim aSelect As Web.UI.HtmlControls.HtmlAnchor
            ' The grid's first row is its header item, where the select-all anchor lives.
            item = CType(.Controls(0).Controls(0), DataGridItem)

            aSelect = CType(item.FindControl("aSelect"), Web.UI.HtmlControls.HtmlAnchor)
            If Not aSelect Is Nothing Then
                aSelect.Attributes.Add("onclick", "javascript:selectAll('" & GridRules.ID & "');return false;")
                aSelect.Attributes.Add("href", "#")
            End If
        End With

        ' RulesMenu uses the same "ids|names" format; each rule becomes a menu entry btnRule1,
        ' btnRule2 and so on, valued "name|id".
        If moBaseBook.BookProp.RulesMenu.Length = 0 Then Exit Sub
        aryId = moBaseBook.BookProp.RulesMenu.Split("|")(0).Split(",")
        aryName = moBaseBook.BookProp.RulesMenu.Split("|")(1).Split(",")

        Dim nIdx As Integer = 0
        For n As Integer = 0 To aryId.Length - 1
            nIdx = nIdx + 1
            m_oBook.dealRuleMenu("btnRule" & n + 1, aryName(n) & "|" & aryId(n))
        Next
    End Sub

#End Region

#Region "为提高客户端效率,将用到的东西缓存在客户端"
    ''' <summary>
    ''' Emits up to three startup scripts: one addActiveBookProp call per entry filled by
    ''' GetTreeInfo, the ops table for this book's kk value, and the format specification from
    ''' moStsRoot.
    ''' </summary>
    Private Sub forClient_createClientCache()
        '1、创建客户端数据缓存
        Dim pts As New Hashtable
        m_oBook.GetTreeInfo(pts, moBaseBook.moTpRoot, moBaseBook.moTsNode)
        If pts.Count > 0 Then
            Dim s As New System.Text.StringBuilder
            s.Append("<script type='text/javascript' language='javascript'>")
            Dim pte As IEnumerator = pts.Keys.GetEnumerator
            While pte.MoveNext
                ' Each entry is serialized with toJson and passed as a string under its own key.
                s.Append("addActiveBookProp(""" & pte.Current & """,""" & toJson(pts(pte.Current), True) & """);")
            End While
            s.Append("</script>")
            ClientScript.RegisterStartupScript(Me.GetType(), "clientcache_proctable", s.ToString)
        End If

        Dim ops As Collections.Hashtable = localDB.getOpsHash(thisConn.conn, moBaseBook.BookProp.kk)
        If ops.Count > 0 Then
            Dim gsSB As New System.Text.StringBuilder
            gsSB.Append("<script type='text/javascript' language='javascript'>")
            gsSB.Append("ops=eval(""(" & toJson(ops, True) & ")"");")
            gsSB.Append("</script>")

            Me.Page.ClientScript.RegisterStartupScript(Me.GetType(), "InitDataScript", gsSB.ToString())
        End If

        '2 新框架，客户端存储格式化信息
        If Not moBaseBook.moStsRoot Is Nothing Then
            ' The format specification is wrapped in single quotes in the script.
            Dim js As Object = Xml2Json(moBaseBook.moStsRoot, True)
            Dim s As String = "<script type='text/javascript' language=""JavaScript"">"
            s += "addActiveBookProp(""formatSpec""" & ", '" & js & "');"
            s += "</script>"
            ClientScript.RegisterStartupScript(Me.GetType(), "formatSpecScript", s)
        End If
    End Sub

    ''' <summary>
    ''' Writes ES.ActiveBook settings as one script under the activebook key; read-only books get
    ''' only the common settings, editable books also get the save URL, checks before saving, the
    ''' buffer size and the refresh flag.
    ''' </summary>
    Private Sub forClient_setActiveBookAtt()
        '2、设置ActiveBook 属性
        Dim ab As String = ""
        ab += "ES.ActiveBook.readonly = " & moBaseBook.BookProp.IsReadOnly.ToString.ToLower & ";" & vbCrLf
        ab += "ES.ActiveBook.appMenu = " & moBaseBook.BookProp.hasRulesMenu.ToString.ToLower & ";" & vbCrLf
        ab += "ES.ActiveBook.forbidCopy = " & moBaseBook.BookProp.ForbidCopy.ToString.ToLower & ";" & vbCrLf
        ab += "ES.ActiveBook.tipDelay = " & moBaseBook.BookProp.TipDelay & ";" & vbCrLf
        ab += "addActiveBookProp('sheetInfo', """ & toJson(moBaseBook.moSheetInfo, True) & """);"
        ab += "ES.ActiveBook.BrowserLang = """ & System.Threading.Thread.CurrentThread.CurrentUICulture.Name.ToLower & """;" & vbCrLf
        ab = ab & "ES.ActiveBook.ShowOkBtnOnCalendar = " & IIf(GetSettings("ShowOkBtnOnCalendar", 0) = 0, "false", "true") & ";" & vbCrLf
        ab += "ES.ActiveBook.BtnSaveTitle = """ & moBaseBook.BookProp.BtnSaveCaption & """;" & vbCrLf
        '工作底稿属性复制后的wiid
        ab = ab & "ES.ActiveBook.WiId = """ & HttpUtility.JavaScriptStringEncode(moBaseBook.BookProp.WiId) & """;" & vbCrLf
        ab = ab & "ES.ActiveBook.rcId = """ & HttpUtility.JavaScriptStringEncode(moBaseBook.BookProp.RcId) & """;" & vbCrLf
        ab += "ES.ActiveBook.LoadingRows = " & mlLoadingRows & ";" & vbCrLf
        ab += "ES.ActiveBook.LoadingMaxRows =" & mlLoadingMaxRows & ";" & vbCrLf
        If moBaseBook.BookProp.IsReadOnly Then
            errWindow.innerScript(Me, ab, , "activebook", , 0)
        Else
            ' The save URL reuses the original query: a wiId is appended when no "&wiId=" appears,
            ' an existing &k= is renamed &k1= before the current kk is appended, and repref=
            ' becomes repref1= before the RtId is appended. E.g. "repref=R1&k=5" ends as
            ' "repref1=R1&k1=5&wiId=W&k=KK&repref=RT".
            Dim para As String = moBaseBook.BookProp.Para
            If para.IndexOf("&wiId=") < 0 Then para += "&wiId=" & moBaseBook.BookProp.WiId
            If para.IndexOf("&k=") > 0 Then para = para.Replace("&k=", "&k1=")
            para += "&k=" & moBaseBook.BookProp.kk

            '替换为新的连接地址
            If para.IndexOf("repref=") >= 0 Then para = para.Replace("repref=", "repref1=")
            para += "&repref=" & moBaseBook.BookProp.RtId
            Dim saveUrl As String = "../Appfunc/preSave.aspx?" & para
            ab += "ES.ActiveBook.saveUrl = """ & HttpUtility.JavaScriptStringEncode(saveUrl) & """;" & vbCrLf

            ab += "ES.ActiveBook.taskName = """ & moBaseBook.BookProp.wftName & """;" & vbCrLf

            '添加保存前校验
            Dim rules As ESCore11.ESRules
            Dim rulesText As String
            rules = New ESCore11.ESRules
            rulesText = ""
            rules.conn(thisConn.m_state)
            Dim f_rule As ESCore11.CESType_FilterRule
            ' Rules are filtered by template, rule type 0, the workflow id when positive, and
            ' esUpdate for new books or esDelete otherwise.
            f_rule.rtIds = moBaseBook.BookProp.RtId
            f_rule.RuleType = 0
            If (moBaseBook.BookProp.wftId > 0) Then
                f_rule.wftId = moBaseBook.BookProp.wftId
            End If
            f_rule.op = IIf(moBaseBook.BookProp.IsNew, ESCore11.Enum_esRuleOp.esUpdate, ESCore11.Enum_esRuleOp.esDelete)
            rules.setFilter(f_rule)
            If (rules.GetAll(False)) Then
                Dim i As Integer
                ' The rule collection is one-based; each RuleId goes to f_appItemToList with a
                ' comma separator to build rulesText.
                For i = 1 To rules.Count Step 1
                    f_appItemToList(rules.Item(i).RuleId, rulesText, ",")
                Next
            End If
            ab += "ES.ActiveBook.rulesBeforeSave = """ & rulesText & """;" & vbCrLf
            rules = Nothing

            '添加动态保存状态清单
            Dim bufferSize As Integer = 50
            If Not System.Configuration.ConfigurationManager.AppSettings("BufferSize") Is Nothing Then
                bufferSize = CType(System.Configuration.ConfigurationManager.AppSettings("BufferSize"), Integer)
            End If
            ab += "dirtyBuffer.bufferSize = " & bufferSize.ToString() & ";" & vbCrLf  'dirtyBuffer 是js中的一个对象，在dirtyBuffer.js中
            '设定是否需要刷新窗口中树节点的状态
            Dim canFresh As Boolean = False
            ' Refresh is enabled only when AutoRefreshWiTreeNode is exactly "1".
            canFresh = GetSettings("AutoRefreshWiTreeNode", "") = "1"
            ab += "var canFresh =" & canFresh.ToString().ToLower() + ";" & vbCrLf

            errWindow.innerScript(Me, ab, , "activebook", , 0)
        End If
    End Sub

    ''' <summary>
    ''' Links the editable cells of each grid into a circular list for the client: cells are visited
    ''' row by row, and each cell with a non-negative s attribute and not hidden by display is
    ''' stored as "r:c" with p (previous editable cell), n (next editable cell) and optional rs and
    ''' cs spans.
    ''' </summary>
    Private Sub forClient_makeCellMap()
        Dim l As Web.UI.HtmlControls.HtmlGenericControl

        For No As Integer = 0 To moBaseBook.moBkRoot.ChildNodes.Count - 1
            If Me.PanelTotal.FindControl("Panel" & No.ToString) Is Nothing Then Continue For
            Dim cellsMap As New Hashtable
            l = CType((CType(Me.PanelTotal.FindControl("Panel" & No.ToString), Web.UI.WebControls.Panel)).FindControl("Grid" & No.ToString), Web.UI.HtmlControls.HtmlGenericControl)
            Dim tr_row As Integer = l.Controls.Count
            If tr_row = 0 Then Continue For
            ' The column count is taken from the first row and used for every row.
            Dim tr_col As Integer = l.Controls(0).Controls.Count
            Dim val_r As Integer = 0
            Dim val_c As Integer = 0
            Dim back_n As String = ""

            For r As Integer = 0 To tr_row - 1
                For c As Integer = 0 To tr_col - 1
                    Dim ctTd As Web.UI.HtmlControls.HtmlGenericControl = CType(l.Controls(r).Controls(c), Web.UI.HtmlControls.HtmlGenericControl)
                    Dim ctTdS As String = ctTd.Attributes.Item("s")
                    Dim ctDiaplay As String = ctTd.Style.Item("display")
                    If ctDiaplay Is Nothing Then ctDiaplay = "block"
                    If Not ctTdS Is Nothing And Not ctDiaplay.Equals("none") Then

                        Dim ctTdSnum As Integer = Integer.Parse(ctTdS)
                        If ctTdSnum > -1 Then
                            Dim cellEditInfo As New Hashtable
                            cellEditInfo.Add("p", val_r & ":" & val_c)
                            cellEditInfo.Add("n", r & ":" & c)
                            If Not ctTd.Attributes.Item("rowspan") Is Nothing Then cellEditInfo.Add("rs", Integer.Parse(ctTd.Attributes.Item("rowspan")))
                            If Not ctTd.Attributes.Item("colspan") Is Nothing Then cellEditInfo.Add("cs", Integer.Parse(ctTd.Attributes.Item("colspan")))
                            cellsMap.Add(r & ":" & c, cellEditInfo)

                            '处理预读信息，判断是否到了编辑区域
                            If cellsMap.Count > 1 And (val_r + val_c) > 0 Then

                                Dim cellEditInfo2 As Hashtable = cellsMap(val_r & ":" & val_c)
                                cellEditInfo2("n") = r & ":" & c
                                cellsMap(val_r & ":" & val_c) = cellEditInfo2


                            Else
                                back_n = r & ":" & c
                            End If

                            '保存上一个有编辑权的单元格坐标
                            val_r = r
                            val_c = c
                        End If

                    End If

                Next
            Next

            '是否需要回滚信息
            If cellsMap.ContainsKey(back_n) Then
                If cellsMap.ContainsKey(val_r & ":" & val_c) Then
                    Dim cellEditInfoAdd As Hashtable = cellsMap(back_n)
                    cellEditInfoAdd("p") = val_r & ":" & val_c
                    cellsMap(back_n) = cellEditInfoAdd

                    Dim cellEditInfoAdd2 As Hashtable = cellsMap(val_r & ":" & val_c)
                    cellEditInfoAdd2("n") = back_n
                    cellsMap(val_r & ":" & val_c) = cellEditInfoAdd2
                End If

            End If
            ' Maps with 1000 or more cells are not sent to the client.
            If cellsMap.Keys.Count < 1000 Then
                '写入客户端文件缓存
                Dim s As New System.Text.StringBuilder
                s.Append("<script type='text/javascript' language='javascript'>")
                s.Append("addActiveBookProp(""cellMap" & No & """,""" & toJson(cellsMap, True) & """);")
                s.Append("</script>")
                ClientScript.RegisterStartupScript(Me.GetType(), "clientcache_cellmap" & No, s.ToString)
            End If


        Next
    End Sub
#End Region

#Region "检查错误公式，方法copy from office1"
    ''' <summary>
    ''' Every formula cell without a deep attribute is marked nomatch with step 1, so it is not
    ''' reported again, and all of them are listed in a single error message.
    ''' </summary>
    Private Sub getErrorFormula()
        If moBaseBook.moFsRoot Is Nothing OrElse moBaseBook.moFsRoot.ChildNodes.Count = 0 Then Exit Sub
        Dim nodelist As XmlNodeList
        Dim node As XmlElement
        Dim errCells As String = ""
        nodelist = moBaseBook.moFsRoot.SelectNodes("fm/rcs/rc[not(@deep)]")
        For Each node In nodelist
            node.SetAttribute("deep", CESEnum_ParseDeep.nomatch)
            node.SetAttribute("step", 1)
            ' Cell addresses are collected with a leading comma, which Substring(1) removes.
            errCells = errCells & "," & CellCombiner(CLng(node.GetAttribute("r1")), CLng(node.GetAttribute("c1")))
        Next
        If nodelist.Count > 0 Then
            errCells = rmFunc(mRm.GetString("S00418"), errCells.Substring(1))
            errWindow.errDebug(Me, IErrorInfo.LocalErrNum.invalidFormula, errCells, True)
        End If
    End Sub

    ''' <summary>
    ''' Splits "name.version" at the last dot, e.g. "R001.12" returns 12 and sets rtId to "R001";
    ''' returns -1 without touching rtId when there is no dot, the dot is first or last, or the
    ''' suffix is not numeric.
    ''' </summary>
    Private Function getTmpVer_(ByVal fn As String, Optional ByRef rtId As String = "") As Long
        Dim idx As Integer = fn.LastIndexOf(".")
        If idx <= 0 Or idx = fn.Length - 1 Then Return -1
        Dim sVer As String = fn.Substring(idx + 1)
        If IsNumeric(sVer) = False Then Return -1
        rtId = fn.Substring(0, idx)
        Return CLng(sVer)
    End Function

    ''' <summary>
    ''' Deletes .css files in the folder whose last write is at least two calendar days ago, except
    ''' the current book's file and the files of the same template with a lower version; other files
    ''' are never touched.
    ''' </summary>
    Private Sub deleteOldCssFile_(ByVal dirPath As String)
        Dim dir As New IO.DirectoryInfo(dirPath)
        Dim fls() As IO.FileInfo = dir.GetFiles
        Dim i As Integer
        For i = 0 To fls.Length - 1
            Dim fl As IO.FileInfo = fls(i)
            If DateDiff("d", fl.LastWriteTime, Now) >= 2 Then '保留2天内的css
                Dim sfl As String = fl.Name
                If sfl.Length > 4 AndAlso sfl.EndsWith(".css") Then
                    sfl = Left(sfl, sfl.Length - 4)
                    If sfl <> moBaseBook.BookProp.fn Then
                        Dim sRtid As String = ""
                        Dim iVer As Long = getTmpVer_(sfl, sRtid)
                        ' Files of this template at an older version are kept; every other old
                        ' stylesheet is deleted.
                        If iVer >= 0 AndAlso sRtid = moBaseBook.BookProp.RtId AndAlso iVer < moBaseBook.BookProp.version Then
                        Else
                            fl.Delete()
                        End If
                    End If


                End If
            End If
        Next
        dir = Nothing

    End Sub
#End Region

#Region "合并单元格"
    Private Function setMergeCells()
        Dim r1 As Long
        Dim r2 As Long
        Dim c1 As Long
        Dim c2 As Long
        If c2 > c1 Or r2 > r1 Then
        Else
        End If

    End Function
#End Region

#Region "写工作号，流水号"
    ''' <summary>
    ''' Scans the fields of the first table, a one-based collection; a field with StdId -1 sets
    ''' workNum and one with -2 sets workPass, the last match winning, and both stay unchanged when
    ''' nothing matches.
    ''' </summary>
    Private Sub getWorkNumField(ByVal oBaseBook As BaseBook, ByRef workNum As xlRng, ByRef workPass As xlRng)
        If oBaseBook Is Nothing Then Exit Sub
        If oBaseBook.Tables.Count > 0 Then
            If oBaseBook.Tables.item(1).fieldNum > 0 Then
                Dim workId As Integer
                For workId = 1 To oBaseBook.Tables.item(1).fieldNum
                    If oBaseBook.Tables.item(1)(workId).StdId <> 0 Then
                        If oBaseBook.Tables.item(1)(workId).StdId = -1 Then
                            workNum = oBaseBook.Tables.item(1)(workId).rng
                        End If
                        If oBaseBook.Tables.item(1)(workId).StdId = -2 Then
                            workPass = oBaseBook.Tables.item(1)(workId).rng
                        End If
                    End If
                Next
            End If
        End If
    End Sub
#End Region


End Class
