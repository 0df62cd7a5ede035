' Lists the signed-in user's work items that are still being processed in a paged, sortable
' DataGrid, and lets the user withdraw them one row at a time or by ticking several rows. The
' first request binds the grid from Page_Load1. Every later action (sorting, the pager buttons,
' go-to-page, withdrawing) first updates view state and then calls setDbGrid again. setDbGrid
' fetches one page through ESWorkItems.GetList and hands the recordset to showGrid, which builds,
' styles and binds the grid. View state carries the zero-based page index, the page count, the
' sort string in the form "field asc" or "field desc", and the column index used to find the
' hidden id cells on a later postback.
Imports Microsoft.VisualBasic
Imports System.Web.UI.WebControls
Imports System.Xml

Imports System.Drawing
Imports System.Runtime.InteropServices

Imports System.Web
Imports System.Web.UI.HtmlControls
Partial Public Class Appfunc_Doing '继承类
    Inherits ESBasePage

    '定义参数
    Dim aepUrl As String '返回aep的访问地址
    ''' <summary>
    ''' Filled by reference from the view-state sort string through getOrderInfo in setDbGrid, then
    ''' passed to GetList.
    ''' </summary>
    Dim msOrdByFld As String = ""      '排序字段(workitem表，哪个表自己制定)
    Dim miOrdBy As Long = 0            '排序标志，1->升序(默认)，0->降序
    ''' <summary>
    ''' grid_itemDataBound adds one byte-count string for every item the grid binds, header
    ''' included. showGrid takes the largest entry to size the grid when the style does not ask for
    ''' a fixed width.
    ''' </summary>
    Dim varrayList As New ArrayList
    Dim pFixedColumn As Integer '冻结列数

    ''' <summary>
    ''' Read from the session on each load. Every styling step below reads it, so the page cannot
    ''' render the grid without it.
    ''' </summary>
    Dim thisstyle As inc.styleInfo
    Dim thisColIndex As colIndex
    '分页－开始
    Sub ShowButton()
        ' Turns the zero-based view-state index into the one-based page label and swaps links for
        ' plain labels at each end. For example, index 0 of 3 pages shows page 1 with First and
        ' Previous as labels. With a single page, both ends show as labels.
        btnGo.Visible = True
        '显示分页控件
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

    '判断数据是否需要排序，并设置排序方式
    Sub dataGridSort(ByVal sender As Object, ByVal e As DataGridSortCommandEventArgs) Handles dbGrid1.SortCommand
        ' Clicking the column that is already sorted flips its direction. Any other column, or an
        ' empty sort string, starts ascending. For example, "name asc" followed by a click on name
        ' gives "name desc"; a click on date then gives "date asc".
        Dim sSortOrd As String
        Dim sSortField As String

        If Not (txtSortField.Value.ToLower().IndexOf(" desc") = -1 And txtSortField.Value.ToLower().IndexOf(" asc") = -1) Then
            ' The field name is the text before the last space.
            sSortField = txtSortField.Value.Substring(0, txtSortField.Value.LastIndexOf(" "))

            If sSortField = e.SortExpression Then
                ' No " asc" means the current order is descending, so the next click goes back to
                ' ascending.
                If txtSortField.Value.ToLower().IndexOf(" asc") = -1 Then
                    sSortOrd = " asc"
                Else
                    sSortOrd = " desc"
                End If
            Else
                sSortOrd = " asc"
            End If
        Else
            sSortOrd = " asc"
        End If

        ' The current page index is kept, so a re-sort stays on the same page number. The saved
        ' string is read again by setDbGrid and by setGridHeaderText.
        txtSortField.Value = e.SortExpression + sSortOrd
        ViewState("sortdbGrid1") = txtSortField.Value

        setDbGrid()
    End Sub

    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click
        ' Non-numeric input falls back to page 1. Anything else is clamped to the range from 1 to
        ' PageCount. For example, "7" with 5 pages becomes 5, which is stored as index 4.
        If Not IsNumeric(txtCurPage.Text) Then
            txtCurPage.Text = 1
        End If
        If txtCurPage.Text > ViewState("PageCount") Then
            txtCurPage.Text = ViewState("PageCount")
        ElseIf txtCurPage.Text < 1 Then
            txtCurPage.Text = 1
        End If

        ViewState("CurrentPageIndex") = txtCurPage.Text - 1
        setDbGrid()
    End Sub

    Sub PageChange(ByVal sender As Object, ByVal e As CommandEventArgs)
        Dim strtag As String

        ' Previous and Next count from the page number still held in lblCurPage from the last
        ' response. There is no bound check here, because ShowButton hides those buttons at each
        ' end.
        strtag = e.CommandArgument.ToString()

        If strtag = "first" Then
            lblCurPage.Text = 1
        ElseIf strtag = "pre" Then
            lblCurPage.Text = lblCurPage.Text - 1
        ElseIf strtag = "next" Then
            lblCurPage.Text = lblCurPage.Text + 1
        ElseIf strtag = "last" Then
            lblCurPage.Text = ViewState("PageCount")
        End If

        ' The label is one-based and the stored index is zero-based.
        ViewState("CurrentPageIndex") = lblCurPage.Text - 1

        setDbGrid() '分页部分显示
    End Sub
    '分页end--------------------

    'viewstate 保存colindex
    Protected Sub Page_Init1(sender As Object, e As EventArgs) Handles Me.Init
        If Not ViewState("thisColIndex") Is Nothing Then
            thisColIndex = DirectCast(ViewState("thisColIndex"), colIndex)
        End If
    End Sub
    ''' <summary>
    ''' Without a connection in the session the page reports the error and stops before thisstyle is
    ''' read or the grid is built.
    ''' </summary>
    Protected Sub Page_Load1(sender As Object, e As EventArgs) Handles Me.Load

        aepUrl = "../Appfunc/Doing.aspx"
        If Session("conn") Is Nothing Then
            errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
            If Not mRm Is Nothing Then
                Page.DataBind()
            End If
            Exit Sub
        End If

        thisstyle = DirectCast(Session("GridStyleStructure"), inc.styleInfo)

        '调用
        If Not IsPostBack Then
            ' On postbacks the grid is not rebuilt here. Its rows come back from view state, and
            ' the event handlers that follow call setDbGrid themselves.
            If Not mRm Is Nothing Then
                Page.DataBind()
            End If

            ' The first request starts on the first page with no sort order.
            ViewState("CurrentPageIndex") = 0
            ViewState("sortdbGrid1") = "" '排序
            setDbGrid()
        End If

    End Sub

    Sub setDbGrid()
        Dim rsGrid As ESCommon.IRecordset
        Dim recordCount As Integer
        Dim workItems As ESCore11.ESWorkItems
        Dim tmpStr As String
        Dim sortStr As String

        ' The string is empty on the first request, before any header has been clicked.
        sortStr = ViewState("sortdbGrid1")
        Call getOrderInfo(sortStr, msOrdByFld, miOrdBy)
        '显示workings主表内容
        Dim pageSize As Integer
        pageSize = thisstyle.pageSize

        ' The field list for the "workings" view is passed to GetList as the columns to return.
        tmpStr = GetShowField(Me, thisConn, "workings")

        ' Shown again here, as NoRecords hides it on a request that finds no rows.
        dbGrid1.Visible = True
        workItems = New ESCore11.ESWorkItems
        ' GetList below is asked for a one-based page number, the index plus one. recordCount is
        ' read back afterwards and falls back to rs.TotalCount while it is still zero.
        workItems.connect(thisConn.m_state)

        '  获取处理中的工作项
        rsGrid = workItems.GetList(thisConn.m_state.userId, ESCore11.CESEnum_wiState.CESEnum_wiState_ON_PROCESSING, Nothing, pageSize, _
                ViewState("CurrentPageIndex") + 1, tmpStr, msOrdByFld, miOrdBy, thisConn.replacerId, recordCount, "", "", 0)

        ' Subtracting vbObjectError turns the COM-style error number back into the component's own
        ' code for errDebug.
        If workItems.errNumber <> 0 Then
            errWindow.errDebug(Me, workItems.errNumber - vbObjectError, workItems.errDescription, True)
            GoTo NoRecords
        End If
        If rsGrid.EOF Then
            ' A page emptied by withdrawing is pulled back to the last page that still exists.
            If ViewState("CurrentPageIndex") > 0 AndAlso recordCount > 0 Then ViewState("CurrentPageIndex") = Math.Ceiling(recordCount / pageSize) - 1 : setDbGrid() : Exit Sub
            GoTo NoRecords
        End If
        If recordCount = 0 Then
            recordCount = rsGrid.TotalCount '总页数
        End If

        Call showGrid(dbGrid1, rsGrid, recordCount)

        GoTo clear

NoRecords:
        ' With nothing to show, the grid is hidden and the pager shows a single page 1 of 1.
        dbGrid1.Visible = False
        lblRecordNum.Text = 0
        ViewState("PageCount") = 1
        ViewState("CurrentPageIndex") = 0
        ShowButton()

' Normal completion jumps here so that the NoRecords reset is skipped.
clear:

        Exit Sub


    End Sub

    ''' <summary>
    ''' The recordset is consumed to EOF while rows are copied, so it cannot be read again after
    ''' this call. On any exception the record count and paging state are reset and the grid is left
    ''' unbound.
    ''' </summary>
    Private Sub showGrid(ByVal g As DataGrid, ByRef rs As ESCommon.IRecordset, ByVal recordCount As Integer)
        '  目的：初始化dbgrid
        '  参数：othergrid:要处理的dbgrid
        Dim i, j As Integer
        Dim count As Integer        '计算总的宽度
        Dim colName As String       '字段名
        Dim llStandard, llAbsolute As Integer   '算两种宽度值，取绝对值大的那个
        Dim dataCon As Object

        Dim dt As System.Data.DataTable
        Dim drNew As System.Data.DataRow

        Dim dv As System.Data.DataView
        Dim hideColStr As String

        If rs.EOF Then
            Exit Sub
        End If

        hideColStr = ""

        Try

            ' GetHiddenCols fills thisColIndex, and recordCount (the list's total) only from a
            ' _count column. thisColIndex is kept in view state so that the withdraw commands on a
            ' later postback can find the id columns.
            hideColStr = GetHiddenCols(rs, thisColIndex, "", True, recordCount)
            ' Saved right away so that the withdraw handlers can read the id column positions on
            ' the next postback, even if binding fails later.
            ViewState("thisColIndex") = thisColIndex
            '冻结窗格时，记录冻结列数
            ViewState("fixedColumnsCount") = pFixedColumn

            '以下用datagrid显示
            dt = New System.Data.DataTable

            ' There is one DataTable column per recordset field. Date fields are typed DateTime so
            ' their values bind as dates rather than text.
            For i = 0 To rs.FieldCount - 1
                colName = rs.FieldName(i)
                dt.Columns.Add(colName)
                dt.Columns(dt.Columns.Count - 1).AllowDBNull = True
                If rs.FieldType(i) = ESCommon.CESDataTypeEnum.CESDate Then
                    dt.Columns(dt.Columns.Count - 1).DataType = System.Type.GetType("System.DateTime")
                End If
            Next

            'recordcount 是获取总的页数
            Dim ipagesize As Integer
            ipagesize = thisstyle.pageSize
            lblRecordNum.Text = recordCount
            ' For example, 25 records with a page size of 10 give 3 pages, and 0 records still
            ' give 1 page.
            ViewState("PageCount") = Math.Max(1, Math.Ceiling(lblRecordNum.Text / ipagesize))

            ' Keeps the pager from showing a page past the end when the total has shrunk.
            If ViewState("CurrentPageIndex") + 1 > ViewState("PageCount") Then
                ViewState("CurrentPageIndex") = ViewState("PageCount") - 1
            End If

            i = 0
            '在添加一行
            While Not (rs.EOF Or rs.BOF)
                ' Copies every row the recordset returned, which is one page, since GetList was
                ' asked for a single page.
                drNew = dt.NewRow()

                For j = 0 To rs.FieldCount - 1
                    dataCon = rs.Fields(j)
                    drNew(j) = dataCon
                Next
                dt.Rows.Add(drNew)
                rs.moveNext()
                i = i + 1
            End While

            dv = New System.Data.DataView(dt)

            With g
                ' The second declared grid column must be a ButtonColumn, or the cast throws into
                ' the general catch below.
                CType(.Columns(1), ButtonColumn).Text = mRm.GetString("S00186") '撤销
                ' Grid-level styles are set before DataBind. DataBind fires grid_itemDataBound,
                ' which fills varrayList, and the width calculation below depends on that list.
                Call DataStyleSet(g)      '动态设置各种样式
                '以下是绑定一个dv
                .DataSource = dv
                .PageSize = ipagesize
                .DataBind()
                '设置datagrid的宽度
                If thisstyle.setHWeight = "1" Then
                    ' A setHWeight of "1" gives a relative width. Otherwise the width comes from
                    ' the widest item in bytes times a font size less one, and the larger result
                    ' is used. For example, 120 bytes with header size 12 and item size 10 gives
                    ' 1320 and 1080, so 1320 is chosen.
                    .Width = System.Web.UI.WebControls.Unit.Parse("96%")
                Else
                    count = 0
                    For i = 0 To varrayList.Count - 1
                        If Val(varrayList(i)) > count Then
                            count = Val(varrayList(i))
                        End If
                    Next
                    '得到了标题的最大长度，单位没有体现
                    '得到单位之后，才能得出具体的表格宽度
                    llAbsolute = count * (Val(thisstyle.thbgFontSize) - 1)
                    '表头字体大小
                    llStandard = count * (Val(thisstyle.HbgFontSize) - 1)
                    '明细字体大小
                    '判断标准
                    If llAbsolute > llStandard Then
                        .Width = System.Web.UI.WebControls.Unit.Parse(llAbsolute.ToString())
                    Else
                        .Width = System.Web.UI.WebControls.Unit.Parse(llStandard.ToString())
                    End If
                End If

                '将表头设置排序
                If .AllowSorting Then
                    ' Marks the sorted column's header from the saved sort string, and only when
                    ' sorting is enabled.
                    Call setGridHeaderText(g, ViewState("sortdbGrid1"))
                End If
                .Attributes.Add("style", "border:1px;margin-top: 20px;margin-left: 20px;margin-bottom: 10px;border-top:1px #666 solid;border-right:1px #666 solid;border-left:1px #666 solid")
                '暂时没有找到设置border-off的设置，border-bottom，只能通过style进行设置；不是border-buttom-color
            End With
        Catch xmle As System.Xml.XmlException
            ' An XML error reports its line number, then resets the record label and the paging
            ' state and redraws the pager.
            errWindow.errDebug(Me, xmle.LineNumber, xmle.Message, True)
            lblRecordNum.Text = 0
            ViewState("PageCount") = 1
            ViewState("CurrentPageIndex") = 0
            ShowButton()
            Exit Sub
        Catch ex As Exception
            ' This branch resets the same view-state values but does not call ShowButton.
            errWindow.errDebug(Me, -491, ex.Message, True)
            lblRecordNum.Text = 0
            ViewState("PageCount") = 1
            ViewState("CurrentPageIndex") = 0
            Exit Sub
        End Try
        '斑马线
        If (thisstyle.turnflag = "1") Then
            ' Runs after binding. Even rows get turnColor1 and odd rows get turnColor2, which
            ' replaces the ItemStyle background for each row.
            Dim mintGrid_Count As Integer
            Dim index As Integer
            mintGrid_Count = g.Items.Count
            For index = 0 To mintGrid_Count - 1
                If (index Mod 2 = 0) Then
                    g.Items(index).BackColor = Color.FromName(thisstyle.turnColor1)
                Else
                    g.Items(index).BackColor = Color.FromName(thisstyle.turnColor2)
                End If
            Next
        End If
        Call ShowButton() '显示分页
        '处理select
        If g.SelectedIndex = -1 And g.Items.Count > 0 Then
            ' Keeps a row selected whenever the grid has rows, including after a page change
            ' leaves the old index out of range.
            g.SelectedIndex = 0
        End If
        If g.SelectedIndex > g.Items.Count - 1 Then
            g.SelectedIndex = 0
        End If

        ' Hides the data columns listed by GetHiddenCols, such as the id columns the withdraw
        ' commands read.
        Call setGridHiddenCols(g, hideColStr, 0, False) '隐藏列设置

    End Sub


    Private Sub dbGrid_ItemCommand(ByVal source As Object, ByVal e As DataGridCommandEventArgs) Handles dbGrid1.ItemCommand
        Dim gItem As DataGridItem
        Dim tmpStr As String
        Dim commandName As String

        ' Restored here so the id offsets from the response that drew these rows are used.
        If Not Me.ViewState("thisColIndex") Is Nothing Then
            thisColIndex = DirectCast(Me.ViewState("thisColIndex"), colIndex)
        End If

        gItem = e.Item
        commandName = e.CommandName

        If commandName = "undo" Then '撤销
            Dim m_Esm As ESCore11.ESM
            m_Esm = New ESCore11.ESM
            m_Esm.connect(thisConn.m_state, Nothing, 1)
            If Not m_Esm.CheckIn(e.Item.Cells(thisColIndex.rcId + Me.dbGrid1.Columns.Count).Text, e.Item.Cells(thisColIndex.wiId + Me.dbGrid1.Columns.Count).Text, Nothing, True) Then

                ' On failure the grid is not refreshed and no success message is queued.
                errWindow.errDebug(Me, m_Esm.errNumber - vbObjectError, m_Esm.errDescription, True)
                m_Esm = Nothing
                Exit Sub
            End If
            m_Esm = Nothing
            '处理成功，重走流程
            setDbGrid()

            ' Builds a client-side VBScript MsgBox call with the resource texts as its message and
            ' title.
            tmpStr = "MsgBox space(5) & """ + mRm.GetString("S00187") + """ & space(15), vbInformation+vbOKOnly,""" + mRm.GetString("S00147") + """" + vbCr
            errWindow.innerScript(Me, tmpStr, "vbscript", "showMsgClientScript", True, 0)
        End If
    End Sub

    Private Sub grid_itemDataBound(ByVal sender As Object, ByVal e As DataGridItemEventArgs) Handles dbGrid1.ItemDataBound
        Dim i As Long
        Dim Len As Integer = 0
        Dim count As Long
        Dim code As System.Text.Encoding

        ' Fires for every item DataBind creates, header included. Items without a DataItem get
        ' header styling over the item styling applied first.
        count = e.Item.Cells.Count

        '对datagrid的列数据进行循环设置
        For i = 0 To count - 1

            With e.Item.Cells(i)
                '设置字体颜色大小等
                .Style.Add("font-size", thisstyle.HbgFontSize.ToString())
                .Style.Add("color", thisstyle.HbgFontColor.ToString())

                If .Controls.Count > 0 Then
                    ' Sort headers and command cells hold a link control, and that control needs
                    ' the font and colour directly, because the cell style alone does not set them
                    ' on it.
                    If String.Compare(.Controls(0).GetType().Name, "linkbutton", True) = 0 Or String.Compare(.Controls(0).GetType().Name, "datagridlinkbutton", True) = 0 Then
                        CType(.Controls(0), LinkButton).Style.Add("font-size", thisstyle.HbgFontSize.ToString())
                        CType(.Controls(0), LinkButton).Style.Add("color", thisstyle.HbgFontColor.ToString())
                    ElseIf String.Compare(.Controls(0).GetType().Name, "HyperLink", True) = 0 Then
                        CType(.Controls(0), HyperLink).Style.Add("font-size", thisstyle.HbgFontSize.ToString())
                        CType(.Controls(0), HyperLink).Style.Add("color", thisstyle.HbgFontColor.ToString())
                    End If
                End If
            End With
        Next
        If e.Item.DataItem Is Nothing Then
            '头部显示
            count = e.Item.Cells.Count
            For i = 0 To count - 1
                With e.Item.Cells(i)
                    '设置字体颜色大小等
                    .Style.Add("font-size", thisstyle.thbgFontSize.ToString())
                    .Style.Add("color", thisstyle.thbgFontColor.ToString())


                    If .Controls.Count > 0 Then
                        If String.Compare(.Controls(0).GetType().Name, "linkbutton", True) = 0 Or String.Compare(.Controls(0).GetType().Name, "datagridlinkbutton", True) = 0 Then
                            CType(.Controls(0), LinkButton).Style.Add("font-size", thisstyle.thbgFontSize.ToString())
                            CType(.Controls(0), LinkButton).Style.Add("color", thisstyle.thbgFontColor.ToString())
                        ElseIf String.Compare(.Controls(0).GetType().Name, "HyperLink", True) = 0 Then
                            CType(.Controls(0), HyperLink).Style.Add("font-size", thisstyle.thbgFontSize.ToString())
                            CType(.Controls(0), HyperLink).Style.Add("color", thisstyle.thbgFontColor.ToString())
                        End If
                    End If
                End With
            Next
        End If
        '增光标
        If e.Item.ItemType = ListItemType.Item Or _
           e.Item.ItemType = ListItemType.AlternatingItem Or _
           e.Item.ItemType = ListItemType.SelectedItem Then
            ' When the selected colour differs from the hover colour, the hover scripts leave a
            ' row alone while it shows the selected colour. Otherwise they simply swap between the
            ' hover colour and HbgColor.
            If Not thisstyle.thselBgColor.Trim.ToLower() = thisstyle.thoverColor.Trim.ToLower() Then
                e.Item.Attributes.Add("onmouseover", "if('" + thisstyle.thselBgColor.Trim.ToLower() + "'!=this.style.backgroundColor){this.style.backgroundColor='" + thisstyle.thoverColor + "'}")
                e.Item.Attributes.Add("onmouseout", "if('" + thisstyle.thselBgColor.Trim.ToLower() + "'!=this.style.backgroundColor){this.style.backgroundColor='" + thisstyle.thoutColor + "'}")
            Else
                e.Item.Attributes.Add("onmouseover", "this.style.backgroundColor='" + thisstyle.thoverColor + "'")
                e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor='" + thisstyle.HbgColor + "'")
            End If
        End If
        '处理表头问题
        For i = 0 To count - 1
            ' Sums the byte length of each cell's text in the default code page. Multi-byte
            ' characters count as more than one byte there, so the width reflects them.
            code = System.Text.Encoding.Default
            Len = Len + code.GetByteCount(e.Item.Cells(i).Text)
        Next
        varrayList.Add(Len.ToString())

    End Sub

    Public Sub DataStyleSet(ByVal g As System.Web.UI.WebControls.DataGrid)
        '  目的：动态设置各种datagrid的样式
        '  输入：g->datagrid控件
        '  返回：     '表头样式设置
        With g
            ' Flags equal to 1 turn a font feature on and any other value turns it off. The one
            ' exception is underline off on the header, which applies the "delUnderline" CSS class
            ' instead.
            .SelectedItemStyle.BackColor = Color.FromName(thisstyle.thselBgColor)
            .HeaderStyle.BackColor = Color.FromName(thisstyle.thBgColor)
            .HeaderStyle.ForeColor = Color.FromName(thisstyle.thbgFontColor)
            .HeaderStyle.Font.Name = thisstyle.thbgFontName
            If thisstyle.setBold = 1 Then
                .HeaderStyle.Font.Bold = True
            Else
                .HeaderStyle.Font.Bold = False
            End If
            If thisstyle.setItalic = 1 Then
                .HeaderStyle.Font.Italic = True
            Else
                .HeaderStyle.Font.Italic = False
            End If
            If thisstyle.setOverline = 1 Then
                .HeaderStyle.Font.Overline = True
            Else
                .HeaderStyle.Font.Overline = False
            End If
            If thisstyle.setUnderline = 1 Then
                .HeaderStyle.Font.Underline = True
            Else
                ' Used in place of setting Font.Underline to False for the header.
                .HeaderStyle.CssClass = "delUnderline"
            End If
            If thisstyle.setStrikeout = 1 Then
                .HeaderStyle.Font.Strikeout = True
            Else
                .HeaderStyle.Font.Strikeout = False
            End If
            ' theight and Htheight must be strings that Unit.Parse accepts, or an exception
            ' reaches showGrid's catch.
            .HeaderStyle.Height = System.Web.UI.WebControls.Unit.Parse(thisstyle.theight)
            If thisstyle.setClrj = 1 Then
                .HeaderStyle.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Center
            Else
                .HeaderStyle.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Left
            End If

            '表头明细样式设置
            .ItemStyle.BackColor = Color.FromName(thisstyle.HbgColor)
            '普通行背景色
            .ItemStyle.ForeColor = Color.FromName(thisstyle.HbgFontColor)
            '普通行字的颜色
            .ItemStyle.Font.Name = thisstyle.HbgFontName
            '字体
            If thisstyle.setHBold = 1 Then
                .ItemStyle.Font.Bold = True
            Else
                .ItemStyle.Font.Bold = False
            End If
            If thisstyle.setHItalic = 1 Then
                .ItemStyle.Font.Italic = True
            Else
                .ItemStyle.Font.Italic = False
            End If
            If thisstyle.setHOverline = 1 Then
                .ItemStyle.Font.Overline = True
            Else
                .ItemStyle.Font.Overline = False
            End If
            If thisstyle.setHUnderline = 1 Then
                .ItemStyle.Font.Underline = True
            Else
                .ItemStyle.Font.Underline = False
            End If
            If thisstyle.setHStrikeout = 1 Then
                .ItemStyle.Font.Strikeout = True
            Else
                .ItemStyle.Font.Strikeout = False
            End If
            If thisstyle.setHClrj = 1 Then
                .ItemStyle.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Center
            Else
                .ItemStyle.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Left
            End If
            '行高设置
            .ItemStyle.Height = System.Web.UI.WebControls.Unit.Parse(thisstyle.Htheight)
        End With
    End Sub

    Protected Sub btnRollBack_Click(sender As Object, e As EventArgs) Handles btnRollBack.Click

        Dim m_Esm As ESCore11.ESM
        m_Esm = New ESCore11.ESM
        m_Esm.connect(thisConn.m_state, Nothing, 1)
        Dim k As Long, count As Long
        ' Zero rows make the loop run no times, so numSuccess stays 0 and the "nothing selected"
        ' alert is shown.
        count = Me.dbGrid1.Items.Count - 1
        Dim numSuccess As Long = 0
        Dim numFail As Long = 0
        Dim rcID, wiID As String
        thisColIndex = DirectCast(ViewState("thisColIndex"), colIndex)

        For k = 0 To count
            Dim selBox As HtmlInputCheckBox
            Try
                ' Expects an HtmlInputCheckBox as the first control of column 0. If the control is
                ' missing or of another type, the exception ends the handler without a refresh or
                ' a message.
                selBox = TryCast(dbGrid1.Items(k).Cells(0).Controls(0), HtmlInputCheckBox)
                If Not selBox.Checked Then Continue For
            Catch ex As Exception
                Exit Sub
            End Try

            ' numSuccess counts the rows that were ticked, not the withdrawals that succeeded.
            ' numFail counts the CheckIn calls that returned false.
            numSuccess = numSuccess + 1

            ' The ids are read the same way as in the single-row undo, from the row data restored
            ' from view state.
            rcID = dbGrid1.Items(k).Cells(thisColIndex.rcId + dbGrid1.Columns.Count).Text
            wiID = dbGrid1.Items(k).Cells(thisColIndex.wiId + dbGrid1.Columns.Count).Text
            If Not m_Esm.CheckIn(rcID, wiID, Nothing, True) Then
                numFail = numFail + 1
            End If
        Next

        ' For example, 3 ticked rows with 1 failure pass 3 and 1 to rmFunc for the message. Every
        ' branch ends by reloading the grid.
        If numSuccess = 0 Then
            errWindow.innerScript(Me, "alert('" & mRm.GetString("S24576") & "');", "JavaScript", "showMsgClientScript", True, 0)
            Me.setDbGrid()
        ElseIf numFail > 0 Then
            errWindow.innerScript(Me, "alert('" & rmFunc(mRm.GetString("S24577"), numSuccess, numFail) & "');", "JavaScript", "showMsgClientScript", True, 0)
            Me.setDbGrid()
        Else
            Me.setDbGrid()
        End If
    End Sub

End Class
