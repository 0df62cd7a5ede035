' Shows the items of an ESCore11.ESTmps collection in a paged, sortable DataGrid, styled from a
' grid style object kept in the session. On the first request Page_Load calls InitData, which puts
' the class id, page index and sort expression into ViewState, and then calls BuildGrd. On each
' postback BuildGrd runs again from ViewState. The paging handlers (btnGo_Click, PageChange) and
' the sort handler (dataGridSort) change ViewState and then call BuildGrd again. BuildGrd loads
' the rows, works out PageCount, keeps the page index in range, binds the grid and calls
' ShowButton to update the navigation controls.
Option Strict Off
Option Explicit On
Imports ESCore11
Imports System.Xml
Imports System.Web.UI.WebControls
Partial Class sysShowTmpList
    Inherits ESBasePage

    ''' <summary>
    ''' Set at the start of every Page_Load, either from Session("GridStyleStructure") or as a new
    ''' default. BuildGrd, DataStyleSet and grid_itemDataBound read the page size, colours and fonts
    ''' from it, so it must be set before any of them runs.
    ''' </summary>
    Dim thisstyle As ESWeb10.inc.styleInfo

    ''' <summary>
    ''' Column positions that match the order in which BuildGrd adds the DataTable columns. col_rtId
    ''' is the last column, and grid_itemDataBound hides it. If the column order changes, this enum
    ''' and BuildGrd must change together.
    ''' </summary>
    Private Enum grd_col
        col_tmpId = 0
        col_tmpName = 1
        col_className = 2
        col_creator = 3
        col_update = 4
        col_date = 5
        col_rtId = 6
    End Enum
    '列出相应的方法>>显示相应方法的按扭
    Sub ShowButton()
        btnGo.Visible = True
        lblCurPage.Text = ViewState("CurrentPageIndex") + 1
        lblPageNum.Text = ViewState("PageCount")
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

    ''' <summary>
    ''' Clicking the column that is already sorted switches between desc and asc, and a new column
    ''' always starts at desc. For example, clicking Name gives "Name  desc" and clicking it again
    ''' gives "Name  asc". The stored text is the column, two spaces, then the direction, and
    ''' BuildGrd passes it to both DataView.Sort and setGridHeaderText.
    ''' </summary>
    Public Sub dataGridSort(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs)
        Dim sSorExp As String
        Dim sSorExpTmp As String
        ' Before any sort, the ViewState entry is Nothing, which VB compares as an empty string,
        ' so the first click takes the Else branch.
        If ViewState("sSortExpType") <> "" And ViewState("sSortExp") = e.SortExpression Then
            If ViewState("sSortExpType") = "desc" Then
                ViewState("sSortExpType") = "asc"
            ElseIf ViewState("sSortExpType") = "asc" Then
                ViewState("sSortExpType") = "desc"
            End If
        Else
            ViewState("sSortExpType") = "desc"
        End If
        ViewState("sSortExp") = e.SortExpression
        sSorExp = e.SortExpression & "  " & ViewState("sSortExpType")
        ViewState("sDgridSortExp") = sSorExp
        '调用历史数据,按当前页显示
        BuildGrd(ViewState("CurrentPageIndex"), ViewState("sDgridSortExp"))
    End Sub
    ''' <summary>
    ''' Non-numeric input becomes 1, and the number is then kept between 1 and PageCount. For
    ''' example, with 4 pages, typing 9 shows page 4 and stores index 3. If no grid has been built
    ''' yet (PageCount is Nothing), the box is just cleared.
    ''' </summary>
    Private Sub btnGo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGo.Click
        If ViewState("PageCount") Is Nothing Then
            txtCurPage.Text = ""
        Else
            If Not IsNumeric(txtCurPage.Text) Then
                txtCurPage.Text = 1
            End If
            If CDbl(txtCurPage.Text) > ViewState("PageCount") Then
                txtCurPage.Text = ViewState("PageCount")
            ElseIf CDbl(txtCurPage.Text) < 1 Then
                txtCurPage.Text = 1
            End If
            ViewState("CurrentPageIndex") = CDbl(txtCurPage.Text) - 1
            '调用历史数据,按当前页显示
            BuildGrd(ViewState("CurrentPageIndex"), ViewState("sDgridSortExp"))
        End If
    End Sub

    ''' <summary>
    ''' Moves the 1-based number in lblCurPage by the command argument and stores it as a 0-based
    ''' index. There is no bounds check here: ShowButton hides the buttons that would step past
    ''' either end, and BuildGrd lowers any index at or above PageCount.
    ''' </summary>
    Public Sub PageChange(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)
        Dim sCmd As Object = e.CommandArgument
        If sCmd = "first" Then
            lblCurPage.Text = 1
        ElseIf sCmd = "pre" Then
            ' With Option Strict Off the label text is treated as a number, so "3" becomes 2.
            lblCurPage.Text -= 1
        ElseIf sCmd = "next" Then
            lblCurPage.Text += 1
        ElseIf sCmd = "last" Then
            lblCurPage.Text = ViewState("PageCount")
        End If
        ViewState("CurrentPageIndex") = CDbl(lblCurPage.Text) - 1
        '调用历史数据,按当前页显示
        BuildGrd(ViewState("CurrentPageIndex"), ViewState("sDgridSortExp"))
    End Sub

    ''' <summary>
    ''' The grid is rebuilt on every request because it is filled in code. On a postback that sorts
    ''' or pages, it is built here and then built again by the event handler with the new ViewState
    ''' values.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Uses the session style object when there is one, otherwise a new default.
        thisstyle = If(Session("GridStyleStructure"), New ESWeb10.inc.styleInfo)
        If Not IsPostBack Then
            If Not (mRm Is Nothing) Then
                Page.DataBind()
            End If
            If Session("conn") Is Nothing Then
                ' Without a session connection, the error is reported and no data is loaded.
                errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
                Exit Sub
            End If

            InitData()
            BuildGrd(ViewState("CurrentPageIndex"), ViewState("sDgridSortExp"))
        Else
            '没有从数据库里面取数
            BuildGrd(ViewState("CurrentPageIndex"), ViewState("sDgridSortExp"))
        End If
    End Sub
    ''' <summary>
    ''' The query value "n" becomes the class id, URL-decoded, or "" when absent. The page and sort
    ''' values are read through Request, and an empty value or the literal "undefined" counts as
    ''' absent, which falls back to page index 0 and no sort.
    ''' </summary>
    Private Sub InitData()
        '得到类名参数
        If Not Request.QueryString("n") Is Nothing Then
            ViewState("classId") = Server.UrlDecode(Request.QueryString("n"))
        Else
            ViewState("classId") = ""
        End If

        If Not Request("sSendDgridCurPage") = "" And Not Request("sSendDgridCurPage") = "undefined" Then
            ViewState("CurrentPageIndex") = Request("sSendDgridCurPage").Trim
        Else
            ViewState("CurrentPageIndex") = 0
        End If
        If Not Request("sSendDgridSortExp") = "" And Not Request("sSendDgridSortExp") = "undefined" Then
            ViewState("sDgridSortExp") = Request("sSendDgridSortExp").Trim
        Else
            ViewState("sDgridSortExp") = ""
        End If

    End Sub
    ''' <summary>
    ''' Loads the whole collection every time, copies it into a DataTable and lets the DataGrid
    ''' handle paging and sorting through a DataView. Any failure resets the page to one empty page.
    ''' </summary>
    Private Sub BuildGrd(ByVal sCurPage As String, ByVal sSorExp As String)
        Dim tmps As ESCore11.ESTmps = New ESCore11.ESTmpsClass
        Dim tmp As ESCore11.ESTmp
        Dim tmpFilter As ESCore11.CESType_FilterTmp
        Dim dt As New DataTable
        Dim dr As DataRow
        Dim dv As DataView
        Dim sPageSize As Integer
        Dim totleTmpNum As Integer
        Dim i As Integer
        Dim index As Integer

        Try
            ' The collection must be given the connection state before setFilter and GetAll.
            tmps.conn(thisConn.m_state)

            '如果不为根目录,设置过滤条件
            If ViewState("classId") <> "T-1" Then
                '不能用try,catch来替代转换方法return -1
                tmpFilter.rtClassId = ViewState("classId").ToString.Replace("T", "")
                '设计权限
                If Not thisConn.m_login.isAdmin And thisConn.m_login.isDesigner Then
                    ' Non-admin designers see only items they can design, limited by their user
                    ' id.
                    tmpFilter.canDesign = True

                    tmpFilter.userId = thisConn.m_state.userId
                End If

                ' The filter is set only when the class id is not "T-1". rtClassId is the id with
                ' every "T" removed, so "T12" gives "12". An empty class id, when there was no "n"
                ' parameter, also takes this branch.
                tmps.setFilter(tmpFilter)

            End If

            ' If the load fails, the error is reported and the method exits, and Finally still
            ' releases tmps.
            If Not tmps.GetAll() Then
                errWindow.errDebug(Me, tmps.errNumber, tmps.errDescription, True)
                Exit Sub
            End If
            '得到搜索到的rt文档的总数
            With dt
                ' The captions come from resource strings, while rtId uses a fixed name. The order
                ' must match grd_col.
                .Columns.Add(New DataColumn(mRm.GetString("S00766"), GetType(String)))
                .Columns.Add(New DataColumn(mRm.GetString("S00589"), GetType(String)))
                .Columns.Add(New DataColumn(mRm.GetString("S00767"), GetType(String)))
                .Columns.Add(New DataColumn(mRm.GetString("S00670"), GetType(String)))
                .Columns.Add(New DataColumn(mRm.GetString("S00671"), GetType(String)))
                .Columns.Add(New DataColumn(mRm.GetString("S00768"), GetType(String)))
                .Columns.Add(New DataColumn("rtId", GetType(String)))

            End With
            If tmps.Count > 0 Then
                ' The collection is indexed from 1 to Count.
                For i = 1 To tmps.Count
                    tmp = tmps.Item(i)

                    dr = dt.NewRow
                    dr(grd_col.col_tmpId) = tmp.RtNo
                    dr(grd_col.col_tmpName) = tmp.rtName
                    dr(grd_col.col_className) = tmp.className
                    dr(grd_col.col_creator) = tmp.CreUName
                    dr(grd_col.col_update) = tmp.UpdUName
                    dr(grd_col.col_date) = tmp.UpdTime
                    dr(grd_col.col_rtId) = tmp.rtId
                    dt.Rows.Add(dr)
                    totleTmpNum += 1
                    tmp = Nothing
                Next
            End If


            dv = New DataView(dt)

            sPageSize = thisstyle.pageSize
            lblRecordNum.Text = totleTmpNum
            ' PageCount is the record count divided by the page size, rounded up, and never less
            ' than 1. For example, 23 records with 10 per page gives 3 pages, and 0 records gives
            ' 1.
            ViewState("PageCount") = Math.Max(1, Math.Ceiling(lblRecordNum.Text / sPageSize))
            ' The record count can shrink between requests, so both the stored index and the
            ' parameter are lowered. For example, index 5 with 3 pages becomes 2.
            If ViewState("CurrentPageIndex") >= ViewState("PageCount") Then
                ViewState("CurrentPageIndex") = ViewState("PageCount") - 1
            End If
            If sCurPage >= ViewState("PageCount") Then
                sCurPage = ViewState("PageCount") - 1
            End If
            With grd
                '数据格式的设置
                DataStyleSet(grd)
                .CellPadding = 0
                .CellSpacing = 0
                .Width = Unit.Parse("98%")
                .DataSource = dv
                .PageSize = sPageSize
                .CurrentPageIndex = sCurPage
                ' The handler is attached before DataBind so that it runs for every item the bind
                ' creates, including the header.
                AddHandler .ItemDataBound, AddressOf grid_itemDataBound

                ' The sort is put on the view before binding, so the grid pages through rows that
                ' are already sorted.
                If .AllowSorting Then
                    '设置排序信息
                    dv.Sort = sSorExp
                End If
                .DataBind()
                ' The header text is set after binding so that it shows the sort column and
                ' direction.
                If .AllowSorting Then
                    '如果Grid允许排序
                    '设置Grid的Header的显示信息（如排序字段的上下色头）
                    publicCls.setGridHeaderText(grd, sSorExp)
                End If
            End With

            ' Row colours alternate only on the current page's items: index 0, 2 and so on get
            ' turnColor1. With this flag on, grid_itemDataBound adds no hover scripts.
            If thisstyle.turnflag = "1" Then
                '设置grd的隔行换色
                For index = 0 To grd.Items.Count - 1
                    If (index Mod 2 = 0) Then grd.Items(index).BackColor = System.Drawing.Color.FromName(thisstyle.turnColor1) Else grd.Items(index).BackColor = System.Drawing.Color.FromName(thisstyle.turnColor2) '偶数行
                Next
            End If

            ShowButton()
            ' Selects the first row when nothing is selected. A selection past the end of this
            ' page, such as 7 on a last page of 3 rows, is reset to 0.
            If grd.SelectedIndex = -1 And grd.Items.Count > 0 Then grd.SelectedIndex = 0
            If grd.SelectedIndex > grd.Items.Count - 1 Then grd.SelectedIndex = 0
        Catch ex As XmlException
            errWindow.errDebug(Me, ex.LineNumber, ex.Message, True)
            lblRecordNum.Text = 0
            ViewState("PageCount") = 1
            ViewState("CurrentPageIndex") = 0
            '列出相应的方法
            ShowButton()
            Exit Sub
        Catch ex As Exception
            errWindow.errDebug(Me, -3001, ex.Message, True)
            lblRecordNum.Text = 0
            ViewState("PageCount") = 1
            ViewState("CurrentPageIndex") = 0
            '列出相应的方法
            ShowButton()
            Exit Sub
        Finally
            tmps = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Runs for every item, including the header. The rtId cell is hidden with CSS, so its value is
    ''' still sent to the browser. onclick calls the client function setRow with ItemIndex plus 1,
    ''' which gives the header 0.
    ''' </summary>
    Private Sub grid_itemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        Dim i As Integer
        Dim TotleCol As Integer
        Dim sSelIndex As Integer
        '隐藏ID列(rtid)
        e.Item.Cells(grd_col.col_rtId).Style.Add("display", "none")

        e.Item.Attributes.Add("onclick", "setRow(" & e.Item.ItemIndex + 1 & ",'" & thisstyle.thselBgColor & "','" & thisstyle.thoutColor & "')")
        e.Item.Style.Add("cursor", "pointer")
        TotleCol = e.Item.Cells.Count
        '设置节点字体样式
        For i = 0 To TotleCol - 1
            With e.Item.Cells(i)
                .Style.Add("font-size", thisstyle.HbgFontSize.ToString)
                .Style.Add("color", thisstyle.HbgFontColor)

                If .Controls.Count > 0 Then
                    ' The type name is compared without regard to case. DataGridLinkButton also
                    ' matches, so the header sort links get the item font and colour.
                    If String.Compare(.Controls(0).GetType.Name, "linkbutton", True) = 0 Or String.Compare(.Controls(0).GetType.Name, "datagridlinkbutton", True) = 0 Then
                        CType(.Controls(0), LinkButton).Style.Add("font-size", thisstyle.HbgFontSize.ToString)
                        CType(.Controls(0), LinkButton).Style.Add("color", thisstyle.HbgFontColor)
                    ElseIf String.Compare(.Controls(0).GetType.Name, "HyperLink", True) = 0 Then
                        CType(.Controls(0), HyperLink).Style.Add("font-size", thisstyle.HbgFontSize.ToString)
                        CType(.Controls(0), HyperLink).Style.Add("color", thisstyle.HbgFontColor)
                    End If
                End If
            End With
        Next
        ' When the background colour would differ from the hover colour, the scripts change it
        ' only on rows not showing the selected colour, so a selected row keeps its highlight.
        ' Otherwise mouseout restores HbgColor on every row except the selected one, where a
        ' SelectedIndex of -1 counts as 0.
        If thisstyle.turnflag = "1" Then Exit Sub
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.SelectedItem Then
            If thisstyle.thselBgColor.Trim.ToLower() <> thisstyle.thoverColor.Trim.ToLower() Then
                '设置onmouseover,onmouseout
                e.Item.Attributes.Add("onmouseover", "if('" & thisstyle.thselBgColor.Trim.ToLower() & "'!=this.style.backgroundColor){this.style.backgroundColor='" & thisstyle.thoverColor & "'}")
                e.Item.Attributes.Add("onmouseout", "if('" & thisstyle.thselBgColor.Trim.ToLower() & "'!=this.style.backgroundColor){this.style.backgroundColor='" & thisstyle.thoutColor & "'}")
            Else
                e.Item.Attributes.Add("onmouseover", "this.style.backgroundColor='" & thisstyle.thoverColor & "'")
                sSelIndex = grd.SelectedIndex
                If sSelIndex < 0 Then sSelIndex = 0
                If sSelIndex <> e.Item.ItemIndex Then
                    e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor='" & thisstyle.HbgColor & "'")
                End If
            End If
        End If
    End Sub

    '--------------------------
    '函数用法:DataStyleSet
    '编写日期:2004/9/20
    '功能描述:设置DataGrid按当前属性值
    '--------------------------
    Sub DataStyleSet(ByVal g As System.Web.UI.WebControls.DataGrid)
        ' Each flag turns its font setting on only when it equals 1, and any other value turns it
        ' off. setClrj and setHClrj choose centre or left alignment. Heights are read with
        ' Unit.Parse, for example "25px".
        With g
            '具体往DataGrid里添加格式
            .SelectedItemStyle.BackColor = System.Drawing.Color.FromName(thisstyle.thselBgColor)
            '设置表头显示的名称
            .HeaderStyle.BackColor = System.Drawing.Color.FromName(thisstyle.thBgColor)   '表头的背景颜色
            .HeaderStyle.ForeColor = System.Drawing.Color.FromName(thisstyle.thbgFontColor)   '表头字体颜色
            .HeaderStyle.Font.Name = thisstyle.thbgFontName
            If thisstyle.setBold = 1 Then .HeaderStyle.Font.Bold = True Else .HeaderStyle.Font.Bold = False
            If thisstyle.setItalic = 1 Then .HeaderStyle.Font.Italic = True Else .HeaderStyle.Font.Italic = False
            If thisstyle.setOverline = 1 Then .HeaderStyle.Font.Overline = True Else .HeaderStyle.Font.Overline = False
            If thisstyle.setUnderline = 1 Then .HeaderStyle.Font.Underline = True Else .HeaderStyle.Font.Underline = False
            If thisstyle.setStrikeout = 1 Then .HeaderStyle.Font.Strikeout = True Else .HeaderStyle.Font.Strikeout = False
            .HeaderStyle.Height = Unit.Parse(thisstyle.theight)
            If thisstyle.setClrj = 1 Then .HeaderStyle.HorizontalAlign = HorizontalAlign.Center Else .HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            '-----------------------------
            .ItemStyle.BackColor = System.Drawing.Color.FromName(thisstyle.HbgColor)
            .ItemStyle.ForeColor = System.Drawing.Color.FromName(thisstyle.HbgFontColor)
            .ItemStyle.Font.Name = thisstyle.HbgFontName
            If thisstyle.setHBold = 1 Then .ItemStyle.Font.Bold = True Else .ItemStyle.Font.Bold = False
            If thisstyle.setHItalic = 1 Then .ItemStyle.Font.Italic = True Else .ItemStyle.Font.Italic = False
            If thisstyle.setHOverline = 1 Then .ItemStyle.Font.Overline = True Else .ItemStyle.Font.Overline = False
            If thisstyle.setHUnderline = 1 Then .ItemStyle.Font.Underline = True Else .ItemStyle.Font.Underline = False
            If thisstyle.setHStrikeout = 1 Then .ItemStyle.Font.Strikeout = True Else .ItemStyle.Font.Strikeout = False
            If thisstyle.setHClrj = 1 Then .ItemStyle.HorizontalAlign = HorizontalAlign.Center Else .ItemStyle.HorizontalAlign = HorizontalAlign.Left
            .ItemStyle.Height = Unit.Parse(thisstyle.Htheight)

        End With

    End Sub

End Class
