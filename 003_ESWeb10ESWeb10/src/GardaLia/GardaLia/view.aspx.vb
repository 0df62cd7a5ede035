' Shows one page at a time of the records from a saved query whose id is kept in
' Session("viewId"), in a sortable and styled DataGrid. Page_Load reads config settings and the
' grid style from the session, sets up view state on the first request, then calls setdbgrid on
' every request. The paging and sort handlers change ViewState and call setdbgrid again. setdbgrid
' loads the query through m_oQry, fetches one page of rows and passes them to showGrid, which
' binds the grid and calls ShowButton. grid_itemDataBound styles each item and formats cell text
' while it is bound. The methods share ViewState keys CurrentPageIndex, PageCount, sortdbGrid1 and
' ifHasCond.
Imports ESWeb10.ESWeb10
#Region "Imports"
Imports System.Data
Imports System.Resources
Imports GardaLia.GardaLia
Imports System
Imports System.Configuration
Imports System.Collections
Imports System.Xml
Imports System.Web
Imports System.Web.UI.WebControls
Imports ESCommon
Imports ESCore11
#End Region
Namespace Global.GardaLia.GardaLia
Public Class Appfunc_view
	Inherits ESBasePage

	''' <summary>
	''' Set from the "name" query value on the first request, then overwritten with m_oQry.Name()
	''' each time setdbgrid loads the query.
	''' </summary>
	Public a_sRptName As String = ""
	''' <summary>
	''' True only when the HeaderStyleWrap setting is numeric and equals 0; while it is False,
	''' grid_itemDataBound marks header-type cells nowrap.
	''' </summary>
	Dim mbStyleWrap As Boolean = False
	''' <summary>
	''' Sort field and direction that publicCls.getOrderInfo parses from ViewState("sortdbGrid1");
	''' both are passed to GetData and recorded in Session("exportPara").
	''' </summary>
	Dim msOrdByFld As String = ""
	Dim miOrdBy As Long = 0
	''' <summary>
	''' Maximum characters shown in a cell before it is cut and " ..." is appended; the default is
	''' 50, the dataMaxLen setting overrides it, and 0 or less turns cutting off.
	''' </summary>
	Dim mIMaxLen As Integer = 50
	''' <summary>
	''' Index of the first cell that grid_itemDataBound formats; cell j reads data column j -
	''' miFixCol.
	''' </summary>
	Dim miFixCol As Integer = 0
	Dim aepUrl As String
	''' <summary>
	''' showGrid uses the largest numeric value among these entries as the multiplier for the grid
	''' width.
	''' </summary>
	Dim varrayList As New ArrayList
	''' <summary>
	''' Grid style taken from Session("GridStyleStructure") on every load; every styling step and
	''' the page size depend on it.
	''' </summary>
	Dim thisstyle As styleInfo
	Dim m_oQry As ESCore11.ESQry = New ESCore11.ESQryClass
	''' <summary>
	''' Syncs the pager with ViewState: CurrentPageIndex is zero-based, so the label shows index +
	''' 1, and each end of the pager swaps its buttons for plain labels when it is reached.
	''' </summary>
	Public Sub ShowButton()
		btnGo.Visible = True
		lblCurPage.Text = ViewState("CurrentPageIndex") + 1
		lblPageNum.Text = ViewState("PageCount")
		'*** 首页 尾页
		If lblCurPage.Text = 1 Then
			lblFirst.Visible = True
			lblPre.Visible = True
			btnFirst.Visible = False
			btnPre.Visible = False
		Else
			lblFirst.Visible = False
			lblPre.Visible = False
			btnFirst.Visible = True
			btnPre.Visible = True
		End If
		' With a single page both comparisons match, so all four buttons are hidden.
		If lblCurPage.Text = lblPageNum.Text Then
			btnNext.Visible = False
			btnLast.Visible = False
			lblNext.Visible = True
			lblLast.Visible = True
		Else
			btnNext.Visible = True
			btnLast.Visible = True
			lblNext.Visible = False
			lblLast.Visible = False
		End If
	End Sub

#Region "        =========================================== 外部接口、属性 Public =========================================="
	''' <summary>
	''' Toggles sort direction when the same column is clicked again and starts any other column
	''' ascending. For example, stored "Name asc" and a click on Name gives "Name desc"; a click on
	''' Age then gives "Age asc".
	''' </summary>
	Public Sub dataGridSort(ByVal sender As Object, ByVal e As DataGridSortCommandEventArgs)
		Dim fld, sortstr As String
		' The key is "sort" plus the grid id, so for dbGrid1 it is the "sortdbGrid1" entry that
		' Page_Load starts as "".
		Dim orderstr As String = CType(ViewState("sort" & sender.id), String)
		' A stored string with neither " asc" nor " desc", including the initial "", falls to the
		' ascending default.
		If Not (orderstr.ToLower.IndexOf(" desc") = -1 And orderstr.ToLower.IndexOf(" asc") = -1) Then
			' The stored field is the text before the first space, matched against the column's
			' SortExpression.
			fld = orderstr.Substring(0, orderstr.IndexOf(" "))
			If fld = e.SortExpression Then
				If orderstr.ToLower.IndexOf(" asc") = -1 Then
					sortstr = " asc"
				Else
					sortstr = " desc"
				End If
			Else
				sortstr = " asc"
			End If
		Else
			sortstr = " asc"
		End If
		' The page index is left as it is, so the sorted grid stays on the current page unless
		' showGrid clamps it.
		ViewState("sort" & sender.id) = e.SortExpression & sortstr
		setdbgrid(CType(Session("viewId"), Integer))
	End Sub
	''' <summary>
	''' Clamps the typed page number to 1..PageCount before rebuilding; non-numeric input becomes 1.
	''' For example, with PageCount 5 an entry of 9 becomes 5 and CurrentPageIndex 4.
	''' </summary>
	Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click
		If Not (IsNumeric(txtCurPage.Text)) Then
			txtCurPage.Text = 1
		End If
		' Casting to Object forces a late-bound numeric comparison with the ViewState value
		' instead of a string comparison.
		If CType(txtCurPage.Text, Object) > ViewState("PageCount") Then
			txtCurPage.Text = ViewState("PageCount")
		ElseIf txtCurPage.Text < 1 Then
			txtCurPage.Text = 1
		End If
		ViewState("CurrentPageIndex") = CType(txtCurPage.Text, Double) - 1
		setdbgrid(CType(Session("viewId"), Integer))
	End Sub
	''' <summary>
	''' Moves relative to the page shown in lblCurPage, which ShowButton last set, then stores it
	''' back as the zero-based index; the label text is converted by late binding for the
	''' arithmetic.
	''' </summary>
	Public Sub PageChange(ByVal sender As Object, ByVal e As CommandEventArgs)
		Dim str As Object = e.CommandArgument
		If str = "first" Then
			lblCurPage.Text = 1
		ElseIf str = "pre" Then
			lblCurPage.Text -= 1
		ElseIf str = "next" Then
			lblCurPage.Text += 1
		ElseIf str = "last" Then
			lblCurPage.Text = ViewState("PageCount")
		End If
		ViewState("CurrentPageIndex") = lblCurPage.Text - 1
		setdbgrid(CType(Session("viewId"), Integer))
	End Sub
#End Region

#Region "        =========================================== 内部过程、函数 Private ========================================="
	''' <summary>
	''' Without Session("conn") an error is reported and no grid is built. Otherwise settings and
	''' style are read on every request, and the grid is rebuilt both on the first request and on
	''' postback.
	''' </summary>
	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		If Session("conn") Is Nothing Then
			errDebug(Me, "44", mRm.GetString("S00272"), True)
			Me.DataBind()
		Else
			If Not mRm Is Nothing Then Me.Page.DataBind()
			aepUrl = "../Appfunc/view.aspx"
			' dataMaxLen is applied only when it is present and numeric; otherwise the default of
			' 50 stays.
			If Not (ConfigurationManager.AppSettings("dataMaxLen") Is Nothing) Then
				If IsNumeric(ConfigurationManager.AppSettings("dataMaxLen")) Then
					mIMaxLen = CType(System.Configuration.ConfigurationManager.AppSettings("dataMaxLen"), Integer)
				End If
			End If
			If Not (ConfigurationManager.AppSettings("HeaderStyleWrap") Is Nothing) Then
				If IsNumeric(ConfigurationManager.AppSettings("HeaderStyleWrap")) Then
					mbStyleWrap = (CType(ConfigurationManager.AppSettings("HeaderStyleWrap"), Double) = 0)
				End If
			End If
            thisstyle = CType(Session("GridStyleStructure"), styleInfo)
			' First request: start on page one and read the condition flag, where "1" means the
			' filter in Session("DataCond") is to be applied.
			If IsPostBack = False Then   '第一次打开页面
                ViewState("CurrentPageIndex") = 0
				If Not (Request.QueryString("ifHasCond") Is Nothing) Then
					ViewState("ifHasCond") = Request.QueryString("ifHasCond")
				Else
					ViewState("ifHasCond") = ""
				End If
				' The report name and query id are read only when no condition flag is given; with
				' a flag, the viewId already held in the session is reused, and a missing repref
				' sets it to 0.
				If ViewState("ifHasCond") = "" Then
					If Not (Request.QueryString("name") Is Nothing) Then a_sRptName = Server.UrlDecode(Request.QueryString("name"))
					If Not (Request.QueryString("repref") Is Nothing) Then
						Session("viewId") = Request.QueryString("repref")
					Else
						Session("viewId") = 0
					End If
				End If

				' Sorting restarts unsorted on every first request, and an unfiltered visit clears
				' any earlier condition.
				ViewState("sortdbGrid1") = ""
				If ViewState("ifHasCond") <> "1" Then Session("DataCond") = ""
				' This runs before setdbgrid, which reads Session("grpFilter").
				mainfunc.SaveGrpFilterToSession(Me, Request)

				setdbgrid(CType(Session("viewId"), Integer))
			Else
				' Postbacks rebuild the grid here too, before the event handlers run, so a paging
				' or sort click builds it a second time with the updated ViewState.
				setdbgrid(CType(Session("viewId"), Integer))
			End If
		End If
	End Sub

    ''' <summary>
    ''' Loads the query definition, fetches one page of rows with the current sort, condition and
    ''' group filter, and hands them to showGrid. Any failure or empty result jumps to errproc,
    ''' which shows an empty single-page state.
    ''' </summary>
    Public Sub setdbgrid(ByVal viewId As Integer)
        m_oQry.conn(thisConn.m_state)
        ' A failed load of the query definition is reported and treated like an empty result.
        If m_oQry.GetOne(1, viewId, thisConn.m_state.userId, False) = False Then
            errDebug(Me, m_oQry.errNumber - vbObjectError, m_oQry.errDescription, True)
            GoTo errproc
        End If
        If m_oQry.bExport Then
            export.Visible = True
        Else
            export.Visible = False
        End If
        a_sRptName = m_oQry.Name()

        Dim sSQL As String = ""
        publicCls.getOrderInfo(CType(ViewState("sortdbGrid1"), String), msOrdByFld, miOrdBy)
        Dim rs As ESCommon.IRecordset
        Dim lRecordNum As Long = 0

        Dim sCond As String = ""
        Dim sGrpFilter As String = ""
        ' The stored condition is used only when the page was opened with ifHasCond=1.
        If ViewState("ifHasCond") = "1" Then sCond = CType(Session("DataCond"), String)

        Dim iPageSize As Integer = thisstyle.PageSize
        sGrpFilter = (CType(Session("grpFilter"), String))
        If sGrpFilter Is Nothing Then sGrpFilter = ""
        Dim sHiddenCols As String = ""

        ' GetData takes a one-based page number, so the zero-based index is increased by 1.
        rs = m_oQry.GetData(viewId, iPageSize, CInt(ViewState("CurrentPageIndex") + 1), sCond, sGrpFilter, False, sHiddenCols, msOrdByFld, miOrdBy, lRecordNum, "", 0)
        If m_oQry.errNumber <> 0 Then
            errDebug(Me, m_oQry.errNumber - vbObjectError, m_oQry.errDescription, True)
            GoTo errproc
        ElseIf rs Is Nothing Then
            GoTo errproc
        ElseIf rs.EOF Then
' Reached by GoTo from each failure path or by falling into the EOF case: hides the grid, resets
' to one page, and hides the condition button unless a filter is active.
errproc:			'没检索到记录
            dbGrid1.Visible = False
            lblRecordNum.Text = 0
            ViewState("PageCount") = 1
            ViewState("CurrentPageIndex") = 0
            ShowButton()
            If ViewState("ifHasCond") <> "1" Then btnGotoCond.Visible = False
            Exit Sub
        End If
        ' When the record count is still 0 after GetData, the recordset's TotalCount is used for
        ' paging instead.
        If lRecordNum = 0 Then lRecordNum = rs.TotalCount
        showGrid(dbGrid1, rs, sHiddenCols, lRecordNum)
        ' Stores the current query settings as "key|value" pairs separated by ";", e.g. viewId 7,
        ' page size 20, index 0 gives "viewId|7;iPageSize|20;CurrentPageIndex|1;...".
        Session("exportPara") = "viewId|" & viewId & ";iPageSize|" & iPageSize & ";CurrentPageIndex|" & ViewState("CurrentPageIndex") + 1 & ";sFilter|" & sCond & ";sGrpFilter|" & sGrpFilter & ";OrdByFld=|" & msOrdByFld & ";OrdBy|" & miOrdBy
    End Sub


	''' <summary>
	''' Copies the recordset into a DataTable, works out the page count, binds the grid, and sets
	''' its width, colours and hidden columns. Any exception resets the pager to a single empty
	''' page.
	''' </summary>
	Private Sub showGrid(ByVal g As DataGrid, ByRef rs As ESCommon.IRecordset, ByVal hiddenCols As String, ByVal lRecordNum As Long)
		Dim i, j, l As Integer
        If rs.EOF Then Exit Sub
        Dim obj As colIndex
        Dim fldname As String
        Dim sHiddenCols As String = ""
		Try
            sHiddenCols = ESVbPub.GetHiddenCols(rs, obj, hiddenCols, False, lRecordNum)

            Dim iPageSize As Integer
            Dim dt As DataTable = New DataTable
            ' One column per field; FieldType 4 becomes DateTime, and grid_itemDataBound later
            ' relies on that type to shorten midnight dates.
            For i = 0 To rs.FieldCount - 1
                fldname = rs.FieldName(i)
                dt.Columns.Add(fldname)
                dt.Columns(dt.Columns.Count - 1).AllowDBNull = True
                If rs.FieldType(i) = 4 Then dt.Columns(dt.Columns.Count - 1).DataType = System.Type.GetType("System.DateTime")
            Next
            iPageSize = thisstyle.PageSize
            lblRecordNum.Text = lRecordNum
            ' PageCount = ceiling(records / page size), at least 1; 45 records with page size 20
            ' give 3.
            ViewState("PageCount") = Math.Max(1, Math.Ceiling(CType(lblRecordNum.Text, Double) / iPageSize))
            ' If the stored page lies past the last page, for example after the record count
            ' shrank, the index is pulled back to the last page.
            If ViewState("CurrentPageIndex") + 1 > ViewState("PageCount") Then
                ViewState("CurrentPageIndex") = ViewState("PageCount") - 1
            End If

            i = 0
            ' Only the rows GetData returned are copied, i.e. the current page.
            Do While Not (rs.EOF Or rs.BOF)
                Dim dr As DataRow = dt.NewRow()
                For j = 0 To rs.FieldCount - 1
                    dr(j) = rs.Fields(j)
                Next
                dt.Rows.Add(dr)
                rs.moveNext()
                i += 1
            Loop
            Dim dv As DataView = New DataView(dt)

            With g
                ' Styles are set before DataBind so the bound items pick them up.
                DataStyleSet(g) '跟换色彩

                .DataSource = dv
                .PageSize = iPageSize
                ' The handler is removed before it is added because showGrid can run twice in one
                ' request, and a second attachment would style each item twice.
                RemoveHandler .ItemDataBound, AddressOf grid_itemDataBound
                AddHandler .ItemDataBound, AddressOf grid_itemDataBound
                .DataBind()
                ' setHWeight "1" gives a fixed 96% width. Otherwise width = largest varrayList
                ' value × (font size − 1), using the larger of the header and item results; for
                ' example, 10 with sizes 12 and 14 gives 110 and 130, so 130 pixels.
                If thisstyle.setHWeight = "1" Then
                    .Width = Web.UI.WebControls.Unit.Parse("96%")
                Else
                    l = 0
                    For i = 0 To varrayList.Count - 1
                        If Val(varrayList(i)) > l Then
                            l = Val(varrayList(i))
                        End If
                    Next i
                    Dim h1, H2 As Integer
                    h1 = l * (Val(thisstyle.thbgFontSize) - 1)
                    H2 = l * (Val(thisstyle.HbgFontSize) - 1)
                    If h1 > H2 Then
                        .Width = Web.UI.WebControls.Unit.Parse(h1.ToString)
                    Else
                        .Width = Web.UI.WebControls.Unit.Parse(H2.ToString)
                    End If
                End If
                ' When sorting is enabled, the header text is updated from the stored sort string.
                If .AllowSorting Then setGridHeaderText(g, CType(ViewState("sortdbGrid1"), String))
                .Attributes.Add("style", "border:1px;margin-top: 20px;margin-left: 20px;margin-bottom: 10px;border-top:1px #666 solid;border-right:1px #666 solid;border-left:1px #666 solid;")
            End With
        Catch ex As XmlException
            errDebug(Me, ex.LineNumber(), ex.Message(), True)
            lblRecordNum.Text = 0
            ViewState("PageCount") = 1
            ViewState("CurrentPageIndex") = 0
            ShowButton()
            Exit Sub
        Catch ex As Exception
            errDebug(Me, -3001, ex.Message(), True)
            lblRecordNum.Text = 0
            ViewState("PageCount") = 1
            ViewState("CurrentPageIndex") = 0
            ShowButton()
            Exit Sub
		End Try
        ' When turnflag is "1", rows alternate colours by position (even indexes turnColor1, odd
        ' turnColor2), overriding the item background set by DataStyleSet.
        If thisstyle.turnflag = "1" Then
            Dim count As Integer = g.Items.Count
            For i = 0 To count - 1
                If (i Mod 2) = 0 Then

                    g.Items(i).BackColor = System.Drawing.Color.FromName(thisstyle.turnColor1)
                Else

                    g.Items(i).BackColor = System.Drawing.Color.FromName(thisstyle.turnColor2)
                End If
            Next
        End If
        ShowButton()
		' Hidden columns are applied last, after binding and colouring.
		If sHiddenCols.Length > 0 Then ESVbPub.setGridHiddenCols(g, sHiddenCols, 0, False)
	End Sub

    ''' <summary>
    ''' Runs for every item the grid creates. First, every cell and any link in it gets the item
    ''' font size and colour. Items without a DataItem (the header and similar rows) are then
    ''' restyled with header fonts. Data rows get hover scripts and formatted text.
    ''' </summary>
    Private Sub grid_itemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        Dim j As Long
        Dim lCount As Long = e.Item.Cells.Count
        For j = 0 To lCount - 1 '标题颜色等
            Dim head As TableCell = e.Item.Cells(j)
            head.Style.Add("font-size", thisstyle.HbgFontSize.ToString())
            head.Style.Add("color", thisstyle.HbgFontColor)
            If head.Controls.Count > 0 Then
                ' Type names are compared case-insensitively, and only a link or hyperlink as the
                ' first control in the cell is restyled.
                If String.Compare(head.Controls(0).GetType().Name, "linkbutton", True) = 0 Or String.Compare(head.Controls(0).GetType().Name, "datagridlinkbutton", True) = 0 Then
                    Dim ss As LinkButton = head.Controls(0)
                    ss.Style.Add("font-size", thisstyle.HbgFontSize.ToString())
                    ss.Style.Add("color", thisstyle.HbgFontColor)
                ElseIf String.Compare(head.Controls(0).GetType().Name, "HyperLink", True) = 0 Then
                    Dim ss As HyperLink = head.Controls(0)
                    ss.Style.Add("font-size", thisstyle.HbgFontSize.ToString())
                    ss.Style.Add("color", thisstyle.HbgFontColor)
                End If
            End If
            head = Nothing
        Next j
        ' Any item without bound data is treated as a header, so the header font settings override
        ' the item ones applied above.
        If e.Item.DataItem Is Nothing Then ''DataItem为Nothing为标题
            lCount = e.Item.Cells.Count
            For j = 0 To lCount - 1
                Dim dc As TableCell = e.Item.Cells(j)
                dc.Style.Add("font-size", thisstyle.thbgFontSize.ToString())
                dc.Style.Add("color", thisstyle.thbgFontColor)
                If dc.Controls.Count > 0 Then
                    If String.Compare(dc.Controls(0).GetType().Name, "linkbutton", True) = 0 Or String.Compare(dc.Controls(0).GetType().Name, "datagridlinkbutton", True) = 0 Then
                        Dim ss As LinkButton = dc.Controls(0)
                        ss.Style.Add("font-size", thisstyle.thbgFontSize.ToString())
                        ss.Style.Add("color", thisstyle.thbgFontColor)
                    ElseIf String.Compare(dc.Controls(0).GetType().Name, "HyperLink", True) = 0 Then
                        Dim ss As HyperLink = dc.Controls(0)
                        ss.Style.Add("font-size", thisstyle.thbgFontSize.ToString())
                        ss.Style.Add("color", thisstyle.thbgFontColor)
                    End If
                End If
                dc = Nothing
            Next

            If Not mbStyleWrap Then
                lCount = e.Item.Cells.Count
                For j = 0 To lCount - 1
                    Dim head As TableCell = e.Item.Cells(j)
                    ' Removing first keeps a single nowrap attribute even if the item is styled
                    ' more than once.
                    head.Attributes.Remove("nowrap")
                    head.Attributes.Add("nowrap", "nowrap")
                    head = Nothing
                Next j
            End If
        Else
            ''datagrid
            If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.SelectedItem Then
                ' When the selected colour differs from the hover colour, the scripts skip a row
                ' already painted the selected colour, so hovering does not clear a selection;
                ' mouseout restores thoutColor. Otherwise, mouseout restores the item background
                ' HbgColor.
                If Not (thisstyle.thselBgColor.Trim().ToLower = thisstyle.thoverColor.Trim().ToLower) Then
                    e.Item.Attributes.Add("onmouseover", "if('" + thisstyle.thselBgColor.Trim().ToLower + "'!=this.style.backgroundColor){this.style.backgroundColor='" & thisstyle.thoverColor & "'}")
                    e.Item.Attributes.Add("onmouseout", "if('" + thisstyle.thselBgColor.Trim().ToLower + "'!=this.style.backgroundColor){this.style.backgroundColor='" + thisstyle.thoutColor + "'}")
                Else
                    e.Item.Attributes.Add("onmouseover", "this.style.backgroundColor='" & thisstyle.thoverColor & "'")
                    e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor='" + thisstyle.HbgColor + "'")
                End If
            End If

            lCount = e.Item.Cells.Count
            ' Hidden cells are skipped; formatted text is HTML-encoded before it is written back
            ' to the cell.
            For j = miFixCol To lCount - 1
                If e.Item.Cells(j).Visible = True Then
                    Dim cellText As String = e.Item.Cells(j).Text
                    Dim showText As String = cellText.Trim()
                    ' DataGrid renders empty values as "&nbsp;", so those cells are left as they
                    ' are.
                    If showText <> "" And showText <> "&nbsp;" Then
                        ' A DateTime value whose time is exactly 00:00:00 is shown as a short date
                        ' only; a date with a time keeps its full text.
                        If IsDate(showText) And e.Item.DataItem(CInt(j - miFixCol)).GetType().ToString().ToLower() = "system.datetime" Then
                            If Hour(showText) = 0 And Minute(showText) = 0 And Second(showText) = 0 Then
                                cellText = CType(showText, DateTime).ToShortDateString
                            End If
                        ElseIf Len(showText) > mIMaxLen And mIMaxLen > 0 Then
                            cellText = Left(showText, mIMaxLen) & " ..."
                        End If
                        e.Item.Cells(j).Text = Server.HtmlEncode(cellText)
                    End If
                End If
            Next j

        End If
    End Sub

    ''' <summary>
    ''' Opens the condition page with isView=1 and this page's address; Page_Load treats a later
    ''' request carrying ifHasCond=1 as filtered.
    ''' </summary>
    Private Sub btnGotoCond_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGotoCond.Click
        Response.Redirect("dataCond.aspx?isView=1&aepUrl=" + aepUrl)
    End Sub

    Public Sub DataStyleSet(ByVal g As DataGrid)
        With g '改变色彩
            .SelectedItemStyle.BackColor = System.Drawing.Color.FromName(thisstyle.thselBgColor)
            .HeaderStyle.BackColor = System.Drawing.Color.FromName(thisstyle.thBgColor)
            .HeaderStyle.ForeColor = System.Drawing.Color.FromName(thisstyle.thbgFontColor)
            .HeaderStyle.Font.Name = thisstyle.thbgFontName
            Dim b As Boolean

            b = (thisstyle.setBold = 1)
            If b = True Then
                .HeaderStyle.Font.Bold = True
            Else
                .HeaderStyle.Font.Bold = False
            End If
            b = (thisstyle.setItalic = 1)
            If b = True Then
                .HeaderStyle.Font.Italic = True
            Else
                .HeaderStyle.Font.Italic = False
            End If
            b = (thisstyle.setOverline = 1)
            If b = True Then
                .HeaderStyle.Font.Overline = True
            Else
                .HeaderStyle.Font.Overline = False
            End If
            b = (thisstyle.setUnderline = 1)
            If b = True Then
                .HeaderStyle.Font.Underline = True
            Else
                .HeaderStyle.Font.Underline = False
            End If
            b = (thisstyle.setStrikeout = 1)
            If b = True Then
                .HeaderStyle.Font.Strikeout = True
            Else
                .HeaderStyle.Font.Strikeout = False
            End If
            .HeaderStyle.Height = System.Web.UI.WebControls.Unit.Parse(CType(thisstyle.theight, String))
            b = (thisstyle.setClrj = 1)
            If b = True Then
                .HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            Else
                .HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            End If
            ''''2-单元格样式
            .ItemStyle.BackColor = System.Drawing.Color.FromName(thisstyle.HbgColor)
            .ItemStyle.ForeColor = System.Drawing.Color.FromName(thisstyle.HbgFontColor)
            .ItemStyle.Font.Name = thisstyle.HbgFontName
            b = (thisstyle.setHBold = 1)
            If b = True Then
                .ItemStyle.Font.Bold = True
            Else
                .ItemStyle.Font.Bold = False
            End If
            b = (thisstyle.setHItalic = 1)
            If b = True Then
                .ItemStyle.Font.Italic = True
            Else
                .ItemStyle.Font.Italic = False
            End If
            b = (thisstyle.setHOverline = 1)
            If b = True Then
                .ItemStyle.Font.Overline = True
            Else
                .ItemStyle.Font.Overline = False
            End If
            b = (thisstyle.setHUnderline = 1)
            If b = True Then
                .ItemStyle.Font.Underline = True
            Else
                .ItemStyle.Font.Underline = False
            End If
            b = (thisstyle.setHStrikeout = 1)
            If b = True Then
                .ItemStyle.Font.Strikeout = True
            Else
                .ItemStyle.Font.Strikeout = False
            End If
            b = (thisstyle.setHClrj = 1)
            If b = True Then
                .ItemStyle.HorizontalAlign = HorizontalAlign.Center
            Else
                .ItemStyle.HorizontalAlign = HorizontalAlign.Left
            End If
            .ItemStyle.Height = System.Web.UI.WebControls.Unit.Parse(CType(thisstyle.Htheight, String))
        End With
    End Sub
#End Region

End Class
End Namespace
