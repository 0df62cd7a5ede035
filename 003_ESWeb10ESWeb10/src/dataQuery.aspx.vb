' Shows one report's records as a paged, sortable master grid with row action buttons. It also
' adds one generated detail grid for each further table, filtered to the master row that is
' selected. setdbgrid fetches the current page through GetData and hands it to showGrid, which
' copies it into a DataTable and binds it; adjustMenu then chooses the row actions and merges rows
' that share a record id. Paging, sorting, selection and command handlers change ViewState and
' rebuild through setdbgrid, and Page_LoadComplete rebuilds again on every postback. ViewState
' holds the current page, page count, sort strings, column index and web-fillable flag, while
' Session supplies the report reference, connection, filter and flag.
Imports ESCal10
Imports ESCore11
Imports System.Configuration
Imports System.Drawing
Imports System.Web.UI.WebControls

Partial Public Class Appfunc_dataQuery
    Inherits ESBasePage

    ''' <summary>
    ''' getOrderInfo fills sOrdByFld and iOrdBy from a stored sort string just before each GetData
    ''' call. aepUrl is set in Page_Load and passed to the condition page.
    ''' </summary>
    Dim sOrdByFld As String = "", iOrdBy As Long = 0, aepUrl As String

    ''' <summary>
    ''' Read from the noCopy app setting without a numeric check. grid_itemDataBound tests it
    ''' against 1 to choose between a script popup and a plain new-window link for the open column.
    ''' </summary>
    Dim miNoCopy As Integer = 0 '允许更新时，点击报告可以链接到修改按钮；等于1时，不弹出，只打开
    ''' <summary>
    ''' Replaced by the dataMaxLen setting only when that setting is numeric. A value of 0 or less
    ''' turns truncation off, because grid_itemDataBound also requires mIMaxLen &gt; 0.
    ''' </summary>
    Dim mIMaxLen As Integer = 50 '可以配置，设置datagrid列最大宽度，超过此长度就以省略符结尾
    ''' <summary>
    ''' Becomes True when the HeaderStyleWrap setting equals 0. While it stays False,
    ''' grid_itemDataBound adds nowrap to every header cell.
    ''' </summary>
    Dim mbStyleWrap As Boolean = False '允许配置，是否对表头进行折行处理
    ''' <summary>
    ''' setdbgrid forces miMultiUpd to 0 whenever the session flag is not "TR". miFixCol is reset to
    ''' dbGrid0.Columns.Count before use, so data field k sits in cell k + miFixCol; with 9 fixed
    ''' columns, field 1 is cell 10.
    ''' </summary>
    Dim miMultiUpd As Integer = -1, miFixCol As Integer = 9 '首次取得表时(miMultiUpd[多任务更新标志]=-1)，取得是否可以进行多任务更新的信息，值放在miMultiUpd里，然后修改为0，固定列9（活动、工作项Id,菜单列，多任务处理，锁定按钮，处理、下一步，撤回，更新，锁定，删除）
    ''' <summary>
    ''' True when the exprotExlToLocal setting is non-zero. Only then does setdbgrid ask the access
    ''' manager for record-level rights; otherwise the checkbox column and the export control are
    ''' hidden.
    ''' </summary>
    Dim mbCanExport As Boolean = False

    ''' <summary>
    ''' Both are copied from the session grid style on each load. turnflag "1" means alternating row
    ''' colours are set after binding and no hover scripts are added. selbgcolor is compared with
    ''' the hover colour when the hover scripts are built.
    ''' </summary>
    Dim selbgcolor As String = "", turnflag As String = ""

    '存放每列内容最大字符数的hashtable
    Dim m_hMaxCharCount As Hashtable = New Hashtable

    '隐藏列
    Dim m_sHiddenCols As String = ""

    ''' <summary>
    ''' m_oTabs is filled by ESVbPub.getTabs_. Item 1 is the master table shown in dbGrid0, and
    ''' items 2 and up become detail grids.
    ''' </summary>
    Dim thisstyle As inc.styleInfo, m_oTabs As ESxlTables = New ESxlTablesClass
    ''' <summary>
    ''' Reset at the start of every setdbgrid, then set in showGrid when any fetched row has a
    ''' non-empty value in the work-item column.
    ''' </summary>
    Dim m_bHasWi As Boolean

    '列号信息
    Dim thisColIndex As colIndex, m_bWebFillable As Boolean = True

    ''' <summary>
    ''' Shows the current page number (the stored zero-based index plus one) and the total. Each
    ''' navigation button is swapped for its plain label when it cannot move: on page 1 for first
    ''' and previous, on the last page for next and last. With a single page both pairs show labels.
    ''' PageCount must already be stored, since the checks compare label text.
    ''' </summary>
    Private Sub ShowButton()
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
    '排序
    Public Sub dataGridSort(ByVal sender As Object, ByVal e As DataGridSortCommandEventArgs)

        ' The sort state is stored under "sort" + grid ID: "sortdbGrid0" for the master grid and
        ' "sortdbGrid" + Tab.Id for detail grids. Page_Load and newDetailTable set both to ""
        ' before the first sort, so sortOpt is not Nothing. The stored form is "<field> asc" or
        ' "<field> desc", and the field is read up to the last space.
        Dim sortOpt As String = ViewState("sort" & sender.id)
        Dim preSort, newSort As String
        '判断上次是否已排序
        If Not (sortOpt.ToLower.IndexOf(" desc") = -1 And sortOpt.ToLower.IndexOf(" asc") = -1) Then
            preSort = sortOpt.Substring(0, sortOpt.LastIndexOf(" "))
            '判断上次的排序字段与本次是否是一个字段
            If preSort = e.SortExpression Then
                '判断上次的排序方式（asc,desc）
                If sortOpt.ToLower.IndexOf(" asc") = -1 Then
                    newSort = " asc"
                Else
                    newSort = " desc"
                End If
            Else
                newSort = " asc"
            End If
        Else
            newSort = " asc"
        End If

        ' Stored under the grid's own key. For dbGrid0 it feeds getOrderInfo in setdbgrid; for a
        ' detail grid it becomes the DataView sort in newDetailTable. The rebuild recreates every
        ' grid, so both kinds pick up the new order.
        ViewState("sort" & sender.id) = e.SortExpression & newSort
        'DataView.Sort排序
        setdbgrid(Session("repref"))
    End Sub

    '改变页数
    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click
        ' Non-numeric input becomes page 1, and other values are clamped to 1..PageCount before
        ' being stored zero-based. For example, 12 with 5 pages becomes 5, stored as index 4.
        If Not IsNumeric(txtCurPage.Text) Then
            txtCurPage.Text = 1
        End If
        If txtCurPage.Text > ViewState("PageCount") Then
            txtCurPage.Text = ViewState("PageCount")
        ElseIf txtCurPage.Text < 1 Then
            txtCurPage.Text = 1
        End If
        ViewState("CurrentPageIndex") = txtCurPage.Text - 1
        '根据第一次到最后一页确定按钮
        setdbgrid(Session("repref"))
    End Sub
    '页面跳转
    Public Sub PageChange(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)
        ' Computes the new page from the number shown in lblCurPage, not from ViewState.
        ' ShowButton hides the first/previous buttons on page 1 and next/last on the last page,
        ' which keeps "pre" and "next" in range. Any other argument leaves the page unchanged.
        Dim arg As Object
        arg = e.CommandArgument
        Select Case arg
            Case "first"
                lblCurPage.Text = 1
            Case "pre"
                lblCurPage.Text = lblCurPage.Text - 1
            Case "next"
                lblCurPage.Text = lblCurPage.Text + 1
            Case "last"
                lblCurPage.Text = ViewState("PageCount")
        End Select
        ' Stored zero-based; setdbgrid passes it plus one to GetData as the page number.
        ViewState("CurrentPageIndex") = lblCurPage.Text - 1
        '根据第一次到最后一页确定按钮
        setdbgrid(Session("repref"))
    End Sub

    ''' <summary>
    ''' Empties and disposes the bound data source (the DataTable built in showGrid) when one is
    ''' set, then disposes the grid itself.
    ''' </summary>
    Protected Sub Page_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If Not dbGrid0.DataSource Is Nothing Then
            dbGrid0.DataSource.clear()
            dbGrid0.DataSource.dispose()
        End If
        dbGrid0.Dispose()
    End Sub

    ''' <summary>
    ''' Page_Load and the command handlers restore thisColIndex from ViewState again once view state
    ''' has been loaded.
    ''' </summary>
    Protected Sub Page_Init1(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Init
        If Not ViewState("thisColIndex") Is Nothing Then thisColIndex = ViewState("thisColIndex")

    End Sub

    ''' <summary>
    ''' Reads the display settings and the session grid style on every request, then splits. A first
    ''' request resets paging, sorting and the condition state, works out whether the report is
    ''' web-fillable, and binds the grid. A postback restores that flag and the column index from
    ''' ViewState and rebuilds the controls that events need; the data rebuild is left to
    ''' Page_LoadComplete.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Return address handed to the condition page by btnGotoCond_Click.
        aepUrl = "../Appfunc/dataQuery.aspx"

        If Not System.Configuration.ConfigurationManager.AppSettings("noCopy") Is Nothing Then
            miNoCopy = System.Configuration.ConfigurationManager.AppSettings("noCopy")
        End If
        If Not System.Configuration.ConfigurationManager.AppSettings("dataMaxLen") Is Nothing Then
            If IsNumeric(System.Configuration.ConfigurationManager.AppSettings("dataMaxLen")) Then
                mIMaxLen = CInt(System.Configuration.ConfigurationManager.AppSettings("dataMaxLen"))
            End If
        End If
        If Not System.Configuration.ConfigurationManager.AppSettings("HeaderStyleWrap") Is Nothing Then
            If IsNumeric(System.Configuration.ConfigurationManager.AppSettings("HeaderStyleWrap")) Then
                ' Only numeric values are taken into account; other text keeps the default False.
                mbStyleWrap = (System.Configuration.ConfigurationManager.AppSettings("HeaderStyleWrap") = 0)
            End If
        End If
        mbCanExport = (publicCls.GetSettings("exprotExlToLocal", 0) <> 0)
        ' The session must hold the grid style structure. Its page size, colours and flags are
        ' read throughout the binding code.
        thisstyle = Session("GridStyleStructure")
        selbgcolor = thisstyle.thselBgColor
        turnflag = thisstyle.turnflag

        If Not IsPostBack Then
            If Not mRm Is Nothing Then Page.DataBind()

            ViewState("CurrentPageIndex") = 0
            ' ifHasCond "1" means a filter condition is active. Any other value clears
            ' Session("DataCond") below, and setdbgrid then skips ReplaceFilterFlds.
            ViewState("ifHasCond") = Request.QueryString("ifHasCond")
            ' Set to an empty string so that dataGridSort and getOrderInfo always receive a string
            ' for the master grid.
            ViewState("sortdbGrid0") = ""


            If ViewState("ifHasCond") <> "1" Then
                Session("DataCond") = ""
            End If

            ' With no connection in session, an error is shown and nothing is bound.
            If Session("conn") Is Nothing Then
                errWindow.errDebug(Me, 3859, mRm.getString("S00272"), True)
                Exit Sub
            Else
                Dim repref As String = Session("repref")
                ' Session("webFillable") caches the flag as "<repref>,<0|1>". It is reused only
                ' when its first part equals the current report reference, and the second part "1"
                ' gives True.
                If Not (Session("webFillable") Is Nothing) AndAlso Session("webFillable").split(",")(0) = repref Then
                    m_bWebFillable = Session("webFillable").split(",")(1) = "1"
                Else
                    ' Otherwise the template properties are read, first through the page
                    ' connection and, if that fails, through a newly connected object with GetOne.
                    ' A failure there shows the error and stops before binding. The result is not
                    ' written back to Session here.
                    Dim oTmp As ESCore11.ESTmp = New ESCore11.ESTmpClass_2

                    If Not oTmp.GetProp_Local(thisConn.conn, repref) Then
                        oTmp.conn(thisConn.m_state, Nothing)
                        If Not oTmp.GetOne(repref, 1) Then
                            errWindow.errDebug(Me, oTmp.errNumber, oTmp.errDescription, True)
                            Exit Sub
                        End If
                    End If

                    m_bWebFillable = oTmp.Prop.WebFillable <> 0
                End If
            End If
            ' Kept in ViewState because postbacks do not repeat this lookup.
            ViewState("TmpWebFillable") = m_bWebFillable

            setdbgrid(Session("repref"))
        Else
            If Session("conn") Is Nothing Then
                errWindow.errDebug(Me, 3859, mRm.getString("S00272"), True)
                Exit Sub
            End If
            m_bWebFillable = ViewState("TmpWebFillable")
            thisColIndex = ViewState("thisColIndex")
            ' Runs during Load, so the lock/open link buttons it adds to the rows exist before
            ' postback events are raised, and their Command events can reach lockApp.
            adjustMenu()
            ' The detail grids are recreated here as well, so that a click on their headers
            ' reaches dataGridSort.
            If dbGrid0.SelectedItem IsNot Nothing AndAlso ESVbPub.getTabs_(Me, m_oTabs, thisConn, Session("repref"), 0) Then
                miFixCol = dbGrid0.Columns.Count
                For i As Integer = 2 To m_oTabs.Count()
                    newDetailTable(m_oTabs.Item(i), dbGrid0.SelectedItem.Cells.Item(thisColIndex.rcId + miFixCol).Text)
                Next
            End If
        End If
    End Sub
    '显示表内容
    Sub setdbgrid(ByVal repref As String)
        ' Rebuilds the page for one report. It fetches the current page of the master table, binds
        ' it through showGrid, applies row actions with adjustMenu, decides export rights, then
        ' recreates a detail grid for each further table. Every failure jumps to No_Records, which
        ' shows an empty single page before the recordset is released at NAV.
        m_bHasWi = False
        '表格最左面几列 
        miFixCol = dbGrid0.Columns.Count

        '这里需要在可操作的record level才能导出
        Dim bRL, bCanExport As Boolean, i, j, lRecordNum As Integer, oTab, oTmpTab As ESxlTable, sFld As String, oACMgr As ESACMgr, lblCurTab As Label, iMaxCount As Integer
        ' Session flag "TW" always shows the empty state. Any flag other than "TR" turns off the
        ' multi-task update mark.
        If Session("flag") = "TW" Then GoTo No_Records
        If Session("flag") <> "TR" Then miMultiUpd = 0  '在定制表格时将允许多任务更新标志设无效

        If Not ESVbPub.getTabs_(Me, m_oTabs, thisConn, repref, 0) Then GoTo No_Records

        ' With no tables the method returns without touching the grid or the paging labels.
        If m_oTabs.Count = 0 Then Exit Sub
        ' Column 2 holds the detail button, which has no use when the report has only the master
        ' table.
        If m_oTabs.Count = 1 Then dbGrid0.Columns(2).Visible = False

        '以下如只有一个表时，显示表的名称放在panelMain外面，以便于隐藏该行
        j = 1

        oTab = m_oTabs.Item(1)
        '显示表格的名称
        lblCurTab = lbl0
        lblCurTab.Text = "[ " & IIf(oTab.Alias <> "", oTab.Alias, oTab.Name) & " ]"
        lblCurTab.Attributes.Add("align", "left")
        lblCurTab.ForeColor = System.Drawing.Color.FromName("#FF9900")
        lblCurTab.Style.Add("margin-left", "40px")
        lblCurTab = Nothing

        ' Splits the stored master sort, such as "name desc", into the field and direction passed
        ' to GetData. An empty string, as set by Page_Load, means no sort.
        publicCls.getOrderInfo(ViewState("sortdbGrid0"), sOrdByFld, iOrdBy)
        ' The style page size is also the fetch size, so each GetData call returns one page.
        iMaxCount = thisstyle.pageSize

        Dim sFromTab As String = ""
        ' While a condition is active, m_oTabs turns it into the text passed to GetData as
        ' sFromTab. An error there is reported with the same error-number shift used for the other
        ' objects and ends in the empty state.
        If ViewState("ifHasCond") = "1" Then
            sFromTab = m_oTabs.ReplaceFilterFlds(Session("DataCond"), False)
            If m_oTabs.errNumber <> 0 Then
                errWindow.errDebug(Me, m_oTabs.errNumber + 2147221504, m_oTabs.errDescription, True)
                GoTo No_Records
            End If
        End If
        Dim sShowFld As String = ESVbPub.GetShowField(Me, thisConn, "report")

        Dim rs As ESCommon.IRecordset = Nothing
        ' CStr of a missing session value gives Nothing, hence the explicit fallback to an empty
        ' filter.
        Dim sDbFilter As String = CStr(Session("grpFilter"))
        If sDbFilter Is Nothing Then sDbFilter = ""
        lRecordNum = 0
        ' Requests page CurrentPageIndex + 1 with iMaxCount rows. sFld comes back as the
        ' hidden-field list handed to showGrid, and lRecordNum as the total count when the call
        ' supplies it.
        rs = oTab.GetData(thisConn.m_state.userId, sDbFilter, "", 0, iMaxCount, CInt(ViewState("CurrentPageIndex") + 1), sFromTab, sShowFld, ESCore11.CESEnum_wiState.sf_all, ESCore11.CESEnum_wiState1.swi_none, "", sFld, sOrdByFld, iOrdBy, lRecordNum, "")
        If oTab.errNumber <> 0 Then
            errWindow.errDebug(Me, oTab.errNumber + 2147221504, oTab.errDescription, True)
            GoTo No_Records
        End If

        If rs.EOF = True OrElse rs.BOF = True Then GoTo No_Records
        ' When GetData leaves the count at 0, the recordset's TotalCount is used instead, so the
        ' page count can still be computed.
        If lRecordNum = 0 Then
            lRecordNum = rs.TotalCount
        End If
        showGrid(dbGrid0, rs, sFld, lRecordNum)

        '根据权限决定哪一列是否可见
        adjustMenu()

        ' bRL starts False and is set only by UserTmpAcl when exporting is configured. Without it,
        ' the checkbox column and the export control are hidden.
        If mbCanExport Then
            oACMgr = New ESACMgr
            oACMgr.connect(thisConn.m_state, Nothing)
            oACMgr.UserTmpAcl(thisConn.m_state.userId, Session("repref"), bRL, bCanExport, False)
            PubWeb.ReleaseComObject(oACMgr)
        End If

        If Not bRL Then
            dbGrid0.Columns(0).Visible = False
            export.Visible = False
        End If
        If panelMain.Controls.Count > 0 Then panelMain.Controls.Clear() '每次更新后都要执行这个，因为新加入的grid的serverid与上一次的id相同，所以必须将上一次生成的grid删除才行

        ' A single table skips the detail loop. The detail grids read the record id of dbGrid0's
        ' selected row, which showGrid sets to row 0 when none was selected.
        If m_oTabs.Count() <= 1 Then GoTo NAV
        For i = 2 To m_oTabs.Count()
            oTmpTab = m_oTabs.Item(i)
            newDetailTable(oTmpTab, dbGrid0.SelectedItem.Cells.Item(thisColIndex.rcId + miFixCol).Text)
        Next

' The success path and No_Records both end here, so the recordset release happens in one place.
NAV:    PubWeb.ReleaseComObject(rs)
        Exit Sub

' Shows an empty single page: zero records, page 1 of 1, navigation reset and detail grids
' removed. The condition button stays visible only while a condition is active, so the user can
' change it.
No_Records:
        dbGrid0.Visible = False
        lblRecordNum.Text = 0
        ViewState("PageCount") = 1
        ViewState("CurrentPageIndex") = 0
        ShowButton()
        If panelMain.Controls.Count > 0 Then panelMain.Controls.Clear()
        If ViewState("ifHasCond") <> "1" Then btnGotoCond.Visible = False
        export.Visible = False
        GoTo NAV
    End Sub

    '设置数据集
    Private Sub showGrid(ByVal g As DataGrid, ByRef rs As ESCommon.IRecordset, ByVal hiddenCols As String, ByVal lRecordNum As Integer)
        ' Copies an open recordset into a DataTable, computes paging, sets the captions of the
        ' fixed action columns and binds the grid; grid_itemDataBound runs for each item during
        ' DataBind. Any exception shows an error and resets the pager to an empty single page.
        ' After binding it applies alternating colours, keeps a valid selected row and hides the
        ' fields named by GetHiddenCols.
        If rs.EOF = True Then Exit Sub
        Dim i, j, iPageIndex, iPageSize As Integer
        Dim fldName As String, value As Object
        Dim dtDate As Date
        ' Dates that fall on this day carry only a time of day, so they are shown as time text.
        Dim stdDate As Date = New Date(1899, 12, 30)
        Dim hiddenColsRet As String = ""
        Try
            ' GetHiddenCols also fills thisColIndex with the positions of the fixed fields in this
            ' recordset. The index is saved at once because postbacks read it back from ViewState.
            hiddenColsRet = ESVbPub.GetHiddenCols(rs, thisColIndex, hiddenCols, True, lRecordNum)
            ViewState("thisColIndex") = thisColIndex
            Dim dtTable As New Data.DataTable
            For i = 0 To rs.FieldCount() - 1
                fldName = rs.FieldName(i)
                ' Columns are added by name only, so they hold strings, and every value is stored
                ' as text.
                dtTable.Columns.Add(fldName)
                dtTable.Columns(dtTable.Columns.Count - 1).AllowDBNull = True
            Next

            ' The process link column points at the _wiId field only when a work-item column was
            ' found. The delProc and lock columns come after all data fields. As a result, in
            ' adjustMenu the lock column is the last cell and delProc the one before it when both
            ' exist.
            If thisColIndex.wiId > 0 Then  '有提取到流程列时才添加lock列
                TryCast(g.Columns(3), HyperLinkColumn).DataNavigateUrlField = "_wiId"
                If thisConn.m_login.isProcessAdmin <> 0 Then
                    dtTable.Columns.Add("delProc")
                End If
            End If

            If thisConn.m_login.isAdmin Then '需求文档要求只有管理员才能看到解锁按钮
                dtTable.Columns.Add("lock")
            End If

            iPageSize = thisstyle.pageSize
            lblRecordNum.Text = lRecordNum
            '确定总页数
            ViewState("PageCount") = System.Math.Max(1, Math.Ceiling(CDbl(lblRecordNum.Text) / iPageSize))
            '如果当前页大于总页数，则当前页等于最后一页
            If ViewState("CurrentPageIndex") + 1 > ViewState("PageCount") Then
                ViewState("CurrentPageIndex") = ViewState("PageCount") - 1
            End If
            Dim dtRow As DataRow
            i = 0
            ' Reads forward until EOF. Each field is copied by position, so DataTable column j
            ' matches recordset field j and therefore the positions in thisColIndex.
            Do While Not (rs.EOF Or rs.BOF)
                dtRow = dtTable.NewRow()              'rs.Fields {0 | 1 | 2 | 3 | 4 | .....
                For j = 0 To rs.FieldCount() - 1
                    '0-wiId, 1-rcId, 2-isHold，3-lockState, 4-lockFiller, 5-lstFiller, 6-lstCaseState, 7-caseState, 8-canUpdate, 9-isFirst, 10-findex, 11,+ - (分属表的) flds, IsMultiTask
                    '将时间格式的日期加以变换
                    value = rs.Fields(j)

                    ' A value dated 1899-12-30, such as 1899-12-30 08:05:00, becomes "8:5:0".
                    ' Other dates are converted to their default string form.
                    If Not value Is System.DBNull.Value AndAlso rs.FieldType(j) = ESCommon.CESEnum_FieldType.fdt_date Then
                        dtDate = CDate(value)
                        If dtDate.Date = stdDate Then
                            value = Format(CDate(value), "H:m:s")
                        End If
                        value = CStr(value)
                    End If
                    dtRow.Item(j) = value

                    ' Any row with a non-empty work-item value marks the page as having work
                    ' items.
                    If j = thisColIndex.wiId AndAlso Not IsDBNull(value) AndAlso value <> "" Then
                        m_bHasWi = True
                    End If
                Next

                dtTable.Rows.Add(dtRow)

                rs.moveNext()
                i = i + 1
            Loop
            With g
                ' Captions for the fixed button columns 2 to 8 come from the resource strings.
                ' grid_itemDataBound later matches these same captions to give each action cell a
                ' menuId.
                TryCast(.Columns(2), ButtonColumn).Text = mRm.getString("S00086")
                TryCast(.Columns(3), HyperLinkColumn).Text = mRm.getString("S00274")
                TryCast(.Columns(4), ButtonColumn).Text = mRm.getString("S00047")
                TryCast(.Columns(5), ButtonColumn).Text = mRm.getString("S00089")
                TryCast(.Columns(6), ButtonColumn).Text = mRm.getString("S00644")
                TryCast(.Columns(7), ButtonColumn).Text = mRm.getString("S00216")
                TryCast(.Columns(8), ButtonColumn).Text = mRm.getString("S00087")
                publicCls.DataStyleSet(g, thisstyle)
                .DataSource = dtTable
                .PageSize = iPageSize
                ' The handler and counters must be in place before DataBind, because the handler
                ' runs for each item during binding. It records the widest row text per grid ID in
                ' m_hMaxCharCount, which SetGridWrapOrNo then reads.
                AddHandler .ItemDataBound, AddressOf grid_itemDataBound
                '初始化hashtable，以记录每一列中内容最长的字符数
                publicCls.InitMaxCharCount(m_hMaxCharCount, .ID)
                ' The handler reads m_sHiddenCols to leave hidden fields out of the width count,
                ' so it is set to this grid's list before binding.
                m_sHiddenCols = hiddenColsRet
                .DataBind()
                '设置当前grid中各列是否折行
                publicCls.SetGridWrapOrNo(g, thisstyle, m_hMaxCharCount(.ID.ToLower))
                ' Marks the header of the currently sorted master column using the stored sort
                ' string.
                If .AllowSorting Then publicCls.setGridHeaderText(g, ViewState("sortdbGrid0"))
                .Attributes.Add("style", "border:1px;margin-top: 20px;margin-left: 20px;margin-bottom: 10px;border-top:1px #666 solid;border-right:1px #666 solid;border-left:1px #666 solid;")
            End With
        Catch ex As System.Xml.XmlException
            errWindow.errDebug(Me, ex.LineNumber, ex.Message, True)
            lblRecordNum.Text = 0
            ViewState("PageCount") = 1
            ViewState("CurrentPageIndex") = 0
            ShowButton()
            Exit Sub
        Catch ex As Exception
            errWindow.errDebug(Me, -3001, ex.Message, True)
            lblRecordNum.Text = 0
            ViewState("PageCount") = 1
            ViewState("CurrentPageIndex") = 0
            ShowButton()
            Exit Sub
        End Try

        ' Alternating colours are applied after binding, by item position: row 0 gets turnColor1,
        ' row 1 gets turnColor2, and so on.
        If turnflag = "1" Then
            Dim cou As Integer = g.Items.Count
            For i = 0 To cou - 1
                If i Mod 2 = 0 Then
                    g.Items(i).BackColor = System.Drawing.Color.FromName(thisstyle.turnColor1)
                Else
                    g.Items(i).BackColor = System.Drawing.Color.FromName(thisstyle.turnColor2)
                End If
            Next
        End If
        ShowButton()
        ' A first bind selects row 0. An index beyond the rows of a shorter page is also reset to
        ' 0, so the detail grids have a selected row whenever rows exist.
        If g.SelectedIndex = -1 And g.Items.Count > 0 Then
            g.SelectedIndex = 0
        End If

        If g.SelectedIndex > g.Items.Count - 1 Then
            g.SelectedIndex = 0
        End If


        ' Hides the data columns named in the list returned by GetHiddenCols.
        ESVbPub.setGridHiddenCols(g, hiddenColsRet, 0, False)
    End Sub

    '调整菜单项
    Public Sub adjustMenu()
        ' Works on the rendered rows of dbGrid0. For each row it uses the lock state, work-item
        ' id, last filler and permission cells to decide which actions to keep, clears the other
        ' buttons, and shows a column only when some row kept its button. It then merges rows that
        ' share a record id. Cells are read at thisColIndex + miFixCol, so showGrid must have
        ' bound the grid and saved the index first.
        If dbGrid0.Items.Count = 0 Then Exit Sub '未发现记录集时，则无需调整

        ' Lock/open links are built only for administrators, and only when the session flag starts
        ' with "T".
        Dim bWiColLoc As Boolean = Session("flag").ToString.Substring(0, 1) = "T" And thisConn.m_login.isAdmin

        Dim itm As DataGridItem, row As TableRow, bUnDo As Boolean, bProcess As Boolean
        Dim preId As String = "", iLockState As Integer = -1
        Dim bShowProc As Boolean = False, bShowUndo As Boolean = False, bShowRedo As Boolean = False, bShowUpdate As Boolean = False, bShowDelete As Boolean = False
        Dim bHasRead As Boolean, bHasRedo As Boolean, bHasUpdate As Boolean, bHasDelete As Boolean
        Dim bHasLockState As Boolean, bLocked As Boolean
        Dim lockCtrlCol As Integer, delProcCtrlCol As Integer
        Dim bCanProc As Boolean

        Dim lnk As LinkButton
        ' The header row comes first among the grid's rows, so lockCtrlCol and delProcCtrlCol are
        ' set there before the data rows use them.
        For Each row In dbGrid0.Controls(0).Controls
            If TryCast(row, DataGridItem).ItemType = ListItemType.Header Then 'This row is the header/footer
                If bWiColLoc Then
                    ' For administrators, showGrid appended the lock column last, so it is the
                    ' final cell.
                    lockCtrlCol = row.Cells.Count - 1 ' cell 的序号 从0开始算，所有多选框都是第一列(序号为0)
                    With row.Cells(lockCtrlCol)
                        .Controls.Clear()
                        .Text = mRm.getString("S00303")
                        .Style.Add("display", "none")
                    End With
                End If

                If (thisColIndex.wiId > 0) And thisConn.m_login.isProcessAdmin Then
                    ' delProc was appended before lock, so it is the last cell, or the one before
                    ' last when the lock column is present.
                    delProcCtrlCol = IIf(bWiColLoc, row.Cells.Count - 2, row.Cells.Count - 1)
                    With row.Cells(delProcCtrlCol)
                        .Controls.Clear()
                        .Text = mRm.getString("S00307") '处理人  
                        .Style.Add("display", "none")
                    End With
                End If

            ElseIf (TryCast(row, DataGridItem).ItemType = ListItemType.Item Or TryCast(row, DataGridItem).ItemType = ListItemType.AlternatingItem Or TryCast(row, DataGridItem).ItemType = ListItemType.SelectedItem) Then
                bUnDo = False : bHasRead = False : bHasRedo = False : bHasUpdate = False : bHasDelete = False

                ' The cell text is converted to a number; lock states 0, 3 and 4 count as locked
                ' below.
                iLockState = row.Cells(thisColIndex.lockState + miFixCol).Text

                ' An empty bound value renders as "&nbsp;" in a DataGrid cell, so both forms mean
                ' the row has no work item.
                bHasLockState = row.Cells(thisColIndex.wiId + miFixCol).Text <> "" AndAlso row.Cells(thisColIndex.wiId + miFixCol).Text <> "&nbsp;"
                bLocked = (iLockState = 0) Or (iLockState = 3) Or (iLockState = 4)
                bUnDo = bHasLockState

                ' A row without a work item may offer update or delete only when locked and when
                ' its canUpdate or CanDelete cell is non-zero. A row with a work item offers the
                ' read and redo actions only when locked and last filled by the current user, plus
                ' delete when isFirst is "2".
                If Not bHasLockState Then
                    If bLocked Then
                        bHasUpdate = (row.Cells(thisColIndex.canUpdate + miFixCol).Text <> 0)
                        bHasDelete = (row.Cells(thisColIndex.CanDelete + miFixCol).Text <> 0)
                    End If
                ElseIf bHasLockState Then
                    If bLocked And (row.Cells(thisColIndex.lstFiller + miFixCol).Text = thisConn.m_state.userId) Then
                        bHasRead = True
                        bHasRedo = True
                        If row.Cells(thisColIndex.isFirst + miFixCol).Text = "2" Then bHasDelete = True
                    End If
                End If

                ' Stays True when no lock link is built. For administrators it follows the lock
                ' state, so an unlocked row gets an open link and no delProc link.
                bCanProc = True 'true:多任务工作项，可以处理、转发、保存；false:单任务工作项无法转发
                If bWiColLoc Then   '用户可能是工作项的多任务的处理人和工作项的其他参与者
                    lnk = New LinkButton
                    lnk.ForeColor = Color.FromName(thisstyle.HbgFontColor)
                    If (bLocked) Then
                        lnk.Text = mRm.getString("S00297") '锁定，可以被任何具有修改权限的用户锁定
                        lnk.CommandName = "lock"
                        bCanProc = True
                    Else
                        lnk.Text = mRm.getString("S00298")
                        lnk.CommandName = "open"
                        bCanProc = False
                    End If


                    ' The record id travels to lockApp as the command argument. The id attribute
                    ' joins the command name and item index, such as "lock-3".
                    lnk.CommandArgument = row.Cells(thisColIndex.rcId + miFixCol).Text
                    lnk.Attributes.Add("id", lnk.CommandName & "-" & TryCast(row, DataGridItem).ItemIndex.ToString)
                    '注意：每次通过Cells(n).Controls.Add方法，在Cells(n)里添加控件时要新建一个控件；不能是同一个控件到处Add
                    row.Cells(lockCtrlCol).Attributes.Add("menuId", lnk.CommandName)
                    With row.Cells(lockCtrlCol).Controls
                        .Clear()
                        .Add(lnk)
                        '添加事件拦截解锁事件
                        AddHandler lnk.Command, AddressOf lockApp
                    End With

                End If

                '隐藏锁定状态列
                If lockCtrlCol > 0 Then row.Cells(lockCtrlCol).Style.Add("display", "none")


                '显示处理权限 
                bProcess = bHasLockState And thisConn.m_login.isProcessAdmin
                ' The delProc link asks for confirmation on the client before it posts back to
                ' dbGrid0_ItemCommand.
                If bProcess And bCanProc Then
                    lnk = New LinkButton
                    lnk.Text = mRm.getString("S00307")
                    lnk.CommandName = "delProc"
                    lnk.ForeColor = Color.FromName(thisstyle.HbgFontColor)
                    lnk.Attributes.Add("onclick", "javascript:return confirm(""" & mRm.getString("S00306") & """)")
                    lnk.Attributes.Add("id", "delProc-" & TryCast(row, DataGridItem).ItemIndex.ToString)
                    row.Cells(delProcCtrlCol).Attributes.Add("menuId", lnk.CommandName)
                    With row.Cells(delProcCtrlCol).Controls
                        '注意：每次通过Cells(n).Controls.Add方法，在Cells(n)里添加控件时要新建一个控件；不能是同一个控件到处Add
                        .Clear()
                        .Add(lnk)
                    End With
                End If

                '隐藏处理人列
                If delProcCtrlCol > 0 Then row.Cells(delProcCtrlCol).Style.Add("display", "none")

                ' In each row, an action whose condition fails loses its button, and the matching
                ' bShow flag turns True when any row keeps it. Columns 5, 6 and 7 also require the
                ' report to be web-fillable.
                If Not bUnDo Then
                    row.Cells(3).Controls.Clear()
                Else
                    bShowProc = True
                End If
                If Not bHasRead Or Not m_bWebFillable Then
                    row.Cells(5).Controls.Clear()
                Else
                    bShowUndo = True
                End If
                If Not bHasRedo Or Not m_bWebFillable Then
                    row.Cells(6).Controls.Clear()
                Else
                    bShowRedo = True
                End If
                If Not bHasUpdate Or Not m_bWebFillable Then
                    row.Cells(7).Controls.Clear()
                Else
                    bShowUpdate = True
                End If
                If Not bHasDelete Then
                    row.Cells(8).Controls.Clear()
                Else
                    bShowDelete = True
                End If
            End If
        Next
        ' Visibility is decided per column after all rows are processed: a column appears only
        ' when at least one row on the page kept its button.
        If Not bShowProc Then ESVbPub.setGridHiddenCols(dbGrid0, delProcCtrlCol - miFixCol, 0, False)
        dbGrid0.Columns(3).Visible = bShowProc
        dbGrid0.Columns(5).Visible = bShowUndo
        dbGrid0.Columns(6).Visible = bShowRedo
        dbGrid0.Columns(7).Visible = bShowUpdate
        dbGrid0.Columns(8).Visible = bShowDelete

        ' Consecutive rows with the same record id text are merged: the later row's cells are
        ' hidden and the first row's cells grow their RowSpan. For three rows with one id, the
        ' first row's cells go to RowSpan 2 and then 3. The loop covers the declared columns, plus
        ' the lock and delProc cells when those are in use.
        Dim MergeID As String = ""
        Dim CurMergeID As String = ""
        Dim PreMergeRow As Integer = 0
        Dim CurMergeRow As Integer = 0
        For Each itm In dbGrid0.Items
            CurMergeID = itm.Cells(thisColIndex.rcId + miFixCol).Text
            If (CurMergeID = MergeID) And (CurMergeID <> "") Then
                For i2 As Integer = 0 To (dbGrid0.Columns.Count - 1) ' 合并cell的循环
                    itm.Cells(i2).Visible = False
                    dbGrid0.Items(PreMergeRow).Cells(i2).RowSpan = Math.Max(1, dbGrid0.Items(PreMergeRow).Cells(i2).RowSpan) + 1
                Next
                If bWiColLoc Then
                    itm.Cells(lockCtrlCol).Visible = False
                    dbGrid0.Items(PreMergeRow).Cells(lockCtrlCol).RowSpan = Math.Max(1, dbGrid0.Items(PreMergeRow).Cells(lockCtrlCol).RowSpan) + 1
                End If
                If bProcess Then
                    itm.Cells(delProcCtrlCol).Visible = False
                    dbGrid0.Items(PreMergeRow).Cells(delProcCtrlCol).RowSpan = Math.Max(1, dbGrid0.Items(PreMergeRow).Cells(delProcCtrlCol).RowSpan) + 1
                End If
            Else
                MergeID = CurMergeID
                PreMergeRow = CurMergeRow
            End If
            CurMergeRow = CurMergeRow + 1
        Next

    End Sub
    '显示产生的报表下的所有（和本结论库对应的）附属节点相对应的数据集
    Sub newDetailTable(ByVal Tab As ESxlTable, ByVal rcId As String)
        ' Adds a caption label and an auto-column grid for one further table, filled with that
        ' table's rows for the given record id. The label and grid IDs come from the table id,
        ' which is also the key of that grid's sort state.
        Dim lbl As Label = New Label, row As DataRow, iColIndex As New colIndex

        '要写一个标签显示表的名称
        With lbl
            .ID = "lbl" & Tab.Id
            .Text = "[ " & IIf(Tab.Alias <> "", Tab.Alias, Tab.Name) & " ]"
            .Font.Bold = True
            .Attributes.Add("align", "left")
            .ForeColor = System.Drawing.Color.FromName("#FF9900")
            .Style.Add("margin-left", "40px")
        End With
        panelMain.Controls.Add(lbl)
        Dim dbGrid As New System.Web.UI.WebControls.DataGrid

        ' The first use of a table gets an empty sort, so getOrderInfo and the DataView receive a
        ' string.
        If ViewState("sortdbGrid" & Tab.Id) Is Nothing Then ViewState("sortdbGrid" & Tab.Id) = ""

        publicCls.getOrderInfo(ViewState("sortdbGrid" & Tab.Id), sOrdByFld, iOrdBy)

        Dim sTab As String = "", dt As DataTable, rs As ESCommon.IRecordset
        Dim sFld As String = ""

        ' Fetches every row for rcId in one call (page size 0, page 1). sTab and sFld start empty,
        ' and sFld comes back as the hidden-field list.
        rs = Tab.GetData(thisConn.m_state.userId, Nothing, rcId, 0, 0, 1, sTab, "", ESCore11.CESEnum_wiState.sf_all, ESCore11.CESEnum_wiState1.swi_none, "", sFld, sOrdByFld, iOrdBy, 0, "")
        ' After the same error-number shift used elsewhere, a result of 4220 is not reported and
        ' processing goes on. Any other error hides the master grid and removes the detail output
        ' already added.
        If Tab.errNumber <> 0 AndAlso Tab.errNumber + 2147221504 <> 4220 Then
            errWindow.errDebug(Me, Tab.errNumber + 2147221504, Tab.errDescription, True)
            dbGrid0.Visible = False
            If panelMain.Controls.Count > 0 Then panelMain.Controls.Clear()
            PubWeb.ReleaseComObject(rs)
            Exit Sub
        End If
        ' An empty result removes the caption, so no title is shown for a table without rows.
        If rs.EOF = True OrElse rs.BOF = True Then
            panelMain.Controls.Remove(lbl)
            PubWeb.ReleaseComObject(rs)
            Exit Sub
        End If

        dt = New DataTable
        For i As Integer = 0 To rs.FieldCount - 1
            dt.Columns.Add(rs.FieldName(i))
            dt.Columns(dt.Columns.Count - 1).AllowDBNull = True
            ' Double fields get a Double column so the DataView sorts them by value, placing 9
            ' before 10, rather than as text, where "10" comes first.
            If rs.FieldType(i) = ESCommon.CESEnum_FieldType.fdt_double Then
                dt.Columns(dt.Columns.Count - 1).DataType = System.Type.GetType("System.Double")
            End If
        Next

        Dim j As Integer
        While Not (rs.EOF Or rs.BOF)

            row = dt.NewRow

            For j = 0 To rs.FieldCount - 1
                ' Nulls stay DBNull; dates and all other values are stored in their string form.
                If IsDBNull(rs.Fields(j)) Then
                    row(j) = System.DBNull.Value
                Else
                    If rs.FieldType(j) = ESCommon.CESEnum_FieldType.fdt_date Then
                        row(j) = CStr(rs.Fields(j))
                    Else
                        row(j) = rs.Fields(j).ToString()
                    End If
                End If
            Next
            dt.Rows.Add(row)
            rs.moveNext()

        End While

        Dim dview As DataView

        dview = New DataView(dt)
        ' The stored sort, such as "amount desc", is also applied here; an empty string keeps the
        ' fetched order.
        dview.Sort = ViewState("sortdbGrid" & Tab.Id)

        If dview.Count = 0 Then
            PubWeb.ReleaseComObject(rs)
            Exit Sub
        End If

        Try
            With dbGrid
                .ID = "dbGrid" & Tab.Id
                .AllowPaging = False
                .AllowSorting = True
                .AutoGenerateColumns = True
                ' With view state off, the grid is not restored between requests and must be
                ' rebuilt on each one.
                .EnableViewState = False
                .CellPadding = 3
                .CellSpacing = 0
                .BorderWidth = Unit.Pixel(1)
                publicCls.DataStyleSet(dbGrid, thisstyle)
                .DataSource = dview
                AddHandler .ItemDataBound, AddressOf grid_itemDataBound
                '初始化hashtable，以记录每一列中内容最长的字符数
                publicCls.InitMaxCharCount(m_hMaxCharCount, .ID)
                ' Set before binding so that the width count in grid_itemDataBound skips this
                ' table's hidden fields.
                m_sHiddenCols = sFld
                .DataBind()
                If .AllowSorting Then publicCls.setGridHeaderText(dbGrid, ViewState("sortdbGrid" & Tab.Id))
                ' The sort handler is attached per grid. It stores the new sort under this grid's
                ' ID and rebuilds the page.
                AddHandler .SortCommand, AddressOf dataGridSort
                .Attributes.Add("style", "margin-top: 5px;margin-bottom: 10px;margin-left:20px;border:1px;border-top:1px #666 solid;border-right:1px #666 solid;border-left:1px #666 solid;")
                publicCls.SetGridWrapOrNo(dbGrid, thisstyle, m_hMaxCharCount(.ID.ToLower))
            End With
        Catch ex As Exception
            errWindow.errDebug(Me, -3001, ex.Message, True)
        End Try
        panelMain.Controls.Add(dbGrid)

        ' A fresh colIndex is used so the master's thisColIndex is left unchanged. The resulting
        ' list hides fields in the detail grid.
        sFld = ESVbPub.GetHiddenCols(rs, iColIndex, sFld, False, 0)
        If sFld.Length > 0 Then
            ESVbPub.setGridHiddenCols(dbGrid, sFld, 0, False)
        End If
        PubWeb.ReleaseComObject(rs)
    End Sub

    '选择数据行：状态设定
    Private Sub dbGrid0_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dbGrid0.SelectedIndexChanged
        ' Selecting a row rebuilds the page, so the detail grids follow the new selection.
        setdbgrid(Session("repref"))
    End Sub

    Private Sub btnGotoCond_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGotoCond.Click
        ' aepUrl tells the condition page where to return.
        Response.Redirect("dataCond.aspx?aepUrl=" & aepUrl)
    End Sub

    ''' <summary>
    ''' A row with a work item has that item removed through RepearWorkItem; a row without one goes
    ''' through deleteCase on its record id. Only after success is the page rebuilt and the deletion
    ''' logged. The log uses the description deleteCase filled in, which stays empty for work items.
    ''' </summary>
    Private Sub dbGrid0_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dbGrid0.DeleteCommand
        '删除按钮处理

        Dim colIdxName() As String
        If Not (ViewState("thisColIndex") Is Nothing) Then thisColIndex = ViewState("thisColIndex")

        Dim sDesc As String = ""
        Dim bTmp As Boolean
        Dim rcId As String
        Dim se As String

        Dim wiId As String
        ReDim colIdxName(2)

        Try
            '删除操作时可以不提示用户，不必使用提示窗口;对大量记录进行管理操作可以单击直接操作
            wiId = e.Item.Cells(thisColIndex.wiId + miFixCol).Text
            rcId = e.Item.Cells(thisColIndex.rcId + miFixCol).Text

            ' An empty cell renders as "&nbsp;", so both forms mean no work item.
            If wiId <> "" And Not wiId = "&nbsp;" Then
                Dim oESM As ESM = New ESMClass
                oESM.connect(thisConn.m_state, Nothing, 1)
                ' When the call fails without an error number, a fixed message is shown; otherwise
                ' the object's description is shown.
                If Not oESM.RepearWorkItem(wiId, -1, "") Then
                    se = "删除失败。"
                    If oESM.errNumber <> 0 Then se = oESM.errDescription
                    errWindow.errDebug(Me, oESM.errNumber + 2147221504, se, True)
                    PubWeb.ReleaseComObject(oESM)
                    Exit Sub
                End If
                PubWeb.ReleaseComObject(oESM)
            Else

                bTmp = deleteCase(rcId, sDesc)
                If Not bTmp Then
                    Exit Sub  '不能删除
                End If
            End If
            setdbgrid(Session("repref"))
            ESVbPub.AddLog(thisConn, mRm.getString("S00290") & " - " & mRm.getString("S00183"), sDesc) '"删除应用系统中的一条结论"
            Exit Sub

        Catch excom As System.Runtime.InteropServices.COMException
            ' COM failures report the error code together with the full name of the failing
            ' method.
            errWindow.errDebug(Me, excom.ErrorCode, excom.TargetSite.DeclaringType.FullName & "." & excom.TargetSite.Name & ": " & excom.Message, True)
        Catch ex As Exception
            errWindow.errDebug(Me, -934, ex.Message & ex.TargetSite.Name, True)
        End Try
    End Sub

    '删除某一知识
    Private Function deleteCase(ByVal sRcId As String, ByRef sDesc As String) As Boolean
        ' Returns True only after every check passes and CaseDelete succeeds; each early exit
        ' leaves the default False. checkState reports whether the case is being edited, the
        ' report name, and a description returned through sDesc for the log. The delete is refused
        ' with a message when isEditByLocker is False or the case is being edited.
        Dim objCase As ESRepCase
        Dim bEdit As Boolean
        Dim sRepName As String
        Dim isEditByLocker As Boolean
        Dim oESM As ESM


        ' An empty record id returns False at once.
        If sRcId = "" Then Exit Function

        objCase = New ESRepCase
        objCase.connect(thisConn.m_state)
        sRepName = ""
        If Not objCase.checkState(sRcId, Nothing, Nothing, Nothing, bEdit, sRepName, sDesc, thisConn.m_state.userId, isEditByLocker) Then
            '注意，这里权限判断时不要考虑是否锁定，删除时才不管是不是被锁定了
            errWindow.errDebug(Me, objCase.errNumber + 2147221504, objCase.errDescription, True)
            PubWeb.ReleaseComObject(objCase)
            Exit Function
        End If
        PubWeb.ReleaseComObject(objCase)
        If isEditByLocker = False Then
            errWindow.errDebug(Me, 817, mRm.getString("S00309"), True)
            Exit Function
        End If

        If bEdit Then
            errWindow.errDebug(Me, 823, publicCls.rmFunc(mRm.getString("S00233"), New String() {sRepName}), True)
            Exit Function
        End If

        oESM = New ESM
        oESM.connect(thisConn.m_state, Nothing, 1)
        If Not oESM.CaseDelete(sRcId, Session("repref"), Nothing) Then
            errWindow.errDebug(Me, oESM.errNumber + 2147221504, oESM.errDescription, True)
            PubWeb.ReleaseComObject(oESM)
            Exit Function
        End If

        PubWeb.ReleaseComObject(oESM)


        deleteCase = True
    End Function

    ''' <summary>
    ''' Shared by the master and detail grids. For every item it applies the header font to the
    ''' cells and their first link, and tags action cells with a menuId taken from the button
    ''' caption. It then styles header-type items or, for data rows, adds confirm prompts, open and
    ''' update links, hover colours, date and length formatting and the per-grid width count.
    ''' </summary>
    Private Sub grid_itemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        Dim i As Long, n As Long, sField As String, sMenuId As String, c As Object
        '对表头处理
        If TryCast(sender, DataGrid).ID.ToLower = "dbgrid0" Then
            e.Item.Cells(1).Style.Add("display", "none")
        End If
        For i = 0 To e.Item.Cells.Count - 1
            With e.Item.Cells(i)
                .Style.Add("font-size", thisstyle.HbgFontSize.ToString)
                .Style.Add("color", thisstyle.HbgFontColor)

                sField = "" : sMenuId = ""
                'the following codes resolved the overlap column titles problem!
                If .Controls.Count > 0 Then
                    c = e.Item.Cells(i).Controls(0)
                    '判断返回的是不是按钮
                    If String.Compare(e.Item.Cells(i).Controls(0).GetType.Name, "linkbutton", True) = 0 Or String.Compare(e.Item.Cells(i).Controls(0).GetType.Name, "datagridlinkbutton", True) = 0 Then
                        TryCast(e.Item.Cells(i).Controls(0), LinkButton).Style.Add("font-size", thisstyle.HbgFontSize.ToString)
                        TryCast(e.Item.Cells(i).Controls(0), LinkButton).Style.Add("color", thisstyle.HbgFontColor)
                        sField = TryCast(e.Item.Cells(i).Controls(0), LinkButton).Text
                    ElseIf String.Compare(e.Item.Cells(i).Controls(0).GetType.Name, "HyperLink", True) = 0 Then
                        TryCast(e.Item.Cells(i).Controls(0), HyperLink).Style.Add("font-size", thisstyle.HbgFontSize.ToString)
                        TryCast(e.Item.Cells(i).Controls(0), HyperLink).Style.Add("color", thisstyle.HbgFontColor)
                        sField = TryCast(e.Item.Cells(i).Controls(0), HyperLink).Text
                    End If
                    ' The captions match those set in showGrid, so each action cell gets a stable
                    ' menuId and its control an id such as "delete-4". Captions that match none
                    ' get nothing.
                    Select Case sField
                        Case mRm.getString("S00047") '纠错
                            sMenuId = "openLnk"
                        Case mRm.getString("S00089") '重做
                            sMenuId = "reDo"
                        Case mRm.getString("S00644") '撤回
                            sMenuId = "unDo"
                        Case mRm.getString("S00216") '为copy菜单
                            sMenuId = "update"
                        Case mRm.getString("S00087") '删除
                            sMenuId = "delete"
                        Case mRm.getString("S00086") '细目
                            sMenuId = "detail"
                        Case mRm.getString("S00274") '处理
                            sMenuId = "proc"
                        Case mRm.getString("S00307") '处理人
                            sMenuId = "delProc"
                    End Select
                    If sMenuId.Length > 0 Then
                        c.Attributes.Add("id", sMenuId & "-" & e.Item.ItemIndex.ToString)
                        .Attributes.Add("menuId", sMenuId)
                    End If

                End If
            End With
        Next
        ' Header, footer and pager items have no DataItem. They get the title font and, unless
        ' mbStyleWrap is set, nowrap on every cell.
        If e.Item.DataItem Is Nothing Then
            For i = 0 To e.Item.Cells.Count - 1
                With e.Item.Cells(i)
                    .Style.Add("font-size", thisstyle.thbgFontSize.ToString)
                    .Style.Add("color", thisstyle.thbgFontColor)

                    If .Controls.Count > 0 Then
                        '判断返回的是不是按钮
                        If String.Compare(e.Item.Cells(i).Controls(0).GetType.Name, "linkbutton", True) = 0 Or String.Compare(e.Item.Cells(i).Controls(0).GetType.Name, "datagridlinkbutton", True) = 0 Then
                            TryCast(e.Item.Cells(i).Controls(0), LinkButton).Style.Add("font-size", thisstyle.thbgFontSize.ToString)
                            TryCast(e.Item.Cells(i).Controls(0), LinkButton).Style.Add("color", thisstyle.thbgFontColor)
                        ElseIf String.Compare(e.Item.Cells(i).Controls(0).GetType.Name, "HyperLink", True) = 0 Then
                            TryCast(e.Item.Cells(i).Controls(0), HyperLink).Style.Add("font-size", thisstyle.thbgFontSize.ToString)
                            TryCast(e.Item.Cells(i).Controls(0), HyperLink).Style.Add("color", thisstyle.thbgFontColor)
                        End If
                    End If
                End With
            Next
            If Not mbStyleWrap Then
                Dim itm As TableCell
                For n = 0 To e.Item.Cells.Count - 1
                    itm = e.Item.Cells(n)
                    itm.Attributes.Remove("nowrap")
                    itm.Attributes.Add("nowrap", "nowrap")
                Next
            End If
        Else
            ' Only dbGrid0 data rows carry the fixed action columns, so confirmations and links
            ' are added only there.
            If TryCast(sender, DataGrid).ID.ToLower = "dbgrid0" And (e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.SelectedItem) Then
                '删除时确认
                If e.Item.Cells(8).Controls.Count > 0 Then
                    If e.Item.Cells(8).Controls(0).GetType.Name.ToLower = "DataGridLinkButton".ToLower Then
                        TryCast(e.Item.Cells(8).Controls(0), LinkButton).Attributes.Add("onclick", "javascript:return confirm(""" + mRm.getString("S00213") + """)")
                    End If
                End If
                'S00304"这是重做操作。"
                If e.Item.Cells(5).Controls.Count > 0 Then
                    If e.Item.Cells(5).Controls(0).GetType.Name.ToLower = "DataGridLinkButton".ToLower Then
                        TryCast(e.Item.Cells(5).Controls(0), LinkButton).Attributes.Add("onclick", "javascript:return confirm(""" + mRm.getString("S00304") + """)")
                    End If
                End If
                If e.Item.Cells(6).Controls.Count > 0 Then
                    If e.Item.Cells(6).Controls(0).GetType.Name.ToLower = "DataGridLinkButton".ToLower Then
                        TryCast(e.Item.Cells(6).Controls(0), LinkButton).Attributes.Add("onclick", "javascript:return confirm(""" + mRm.getString("S00305") + """)")
                    End If
                End If

                ' Read-only link to the record, carrying the report, record id, session flag and
                ' the row's work-item cell text.
                Dim sRepUrl As String = "main.aspx?repref=" & Session("repref") & "&rcId=" & e.Item.Cells(thisColIndex.rcId + miFixCol).Text & "&flag=" & Session("flag") & "&aepUrl=rcFrame.aspx&isReadOnly=1&openWiId=" & e.Item.Cells(thisColIndex.wiId + miFixCol).Text

                ' With noCopy 1, the open column opens a named popup window through script and the
                ' link itself stays on the page. Otherwise it is a plain link opening in a new
                ' window.
                If miNoCopy = 1 Then
                    '可以更新时，点击报告可以链接到修改按钮，不弹出，只打开
                    With TryCast(e.Item.Cells(4).Controls(0), LinkButton).Attributes
                        .Remove("href")
                        .Add("href", "#")
                        .Remove("target")
                        .Add("target", "_self")
                        .Remove("onclick")
                        .Add("onclick", "javascript:window.open('" & sRepUrl & "', 'answer', 'scrollbars=1,directories=no,location=no,menubar=no,resizable=1,status=no,toolbar=no');")
                    End With
                Else
                    With TryCast(e.Item.Cells(4).Controls(0), LinkButton).Attributes
                        .Remove("href")
                        .Add("href", sRepUrl)
                        .Remove("target")
                        .Add("target", "_blank")
                    End With
                End If


                '添加允许更新时的链接
                If e.Item.Cells(7).Controls.Count > 0 Then
                    If e.Item.Cells(7).Controls(0).GetType.Name.ToLower = "DataGridLinkButton".ToLower Then
                        ' The update link opens the same page with isReadOnly=0 and without a
                        ' work-item id.
                        sRepUrl = "main.aspx?repref=" & Session("repref") & "&rcId=" & e.Item.Cells(thisColIndex.rcId + miFixCol).Text & "&flag=" & Session("flag") & "&aepUrl=rcFrame.aspx&isReadOnly=0"
                        With TryCast(e.Item.Cells(7).Controls(0), LinkButton).Attributes
                            .Remove("href")
                            .Add("href", sRepUrl)
                            .Remove("target")
                            .Add("target", "_blank")
                        End With
                    End If
                End If
            End If
            ' In alternating-colour mode, rows keep the colours set in showGrid and get no hover
            ' scripts.
            If turnflag = "1" Then

            Else
                '最终的状态颜色处理
                If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.SelectedItem Then
                    '为数据行添加鼠标滑动显示的颜色
                    If Not selbgcolor.Trim.ToLower = thisstyle.thoverColor.Trim.ToLower Then
                        e.Item.Attributes.Add("onmouseover", "if('" + selbgcolor.Trim.ToLower + "'!=this.style.backgroundColor){this.style.backgroundColor='" & thisstyle.thoverColor & "'}")
                        e.Item.Attributes.Add("onmouseout", "if('" + selbgcolor.Trim.ToLower + "'!=this.style.backgroundColor){this.style.backgroundColor='" & thisstyle.thoutColor & "'}")
                    Else
                        e.Item.Attributes.Add("onmouseover", "this.style.backgroundColor='" & thisstyle.thoverColor & "'")
                        Dim iSelIndex As Integer = dbGrid0.SelectedIndex
                        If iSelIndex < 0 Then iSelIndex = 0
                        If Not iSelIndex = e.Item.ItemIndex Then
                            e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor='" & thisstyle.HbgColor & "'")
                        End If
                    End If
                End If
            End If
            ' Detail grids have no fixed columns, so their data start at cell 0. The rcId cell and
            ' the first data cell are never reformatted.
            Dim iFixCol As Long = miFixCol
            If TryCast(sender, DataGrid).ID.ToLower <> "dbgrid0" Then iFixCol = 0
            For i = iFixCol To e.Item.Cells.Count - 1
                If e.Item.Cells(i).Visible = True And i > iFixCol And i <> thisColIndex.rcId + iFixCol Then
                    sField = (e.Item.Cells(i).Text).Trim
                    If Not sField = "" Then
                        ' A value whose bound item is a DateTime with a midnight time shows only
                        ' the date. Other text longer than mIMaxLen is cut; with 50, a
                        ' 60-character value keeps 50 characters plus " ...".
                        If IsDate(sField) And e.Item.DataItem(CInt(i - iFixCol)).GetType().ToString.ToLower = "system.datetime" Then
                            If Hour(sField) = 0 And Minute(sField) = 0 And Second(sField) = 0 Then
                                e.Item.Cells(i).Text = CDate(sField).ToShortDateString
                            End If
                        Else
                            If Len(sField) > mIMaxLen And mIMaxLen > 0 Then
                                e.Item.Cells(i).Text = Left(sField, mIMaxLen) & " ..."
                            End If
                        End If
                    End If
                End If
            Next

            ' Unless setHWeight is "1", the byte lengths of this row's non-hidden cell texts are
            ' summed with the default encoding. The largest sum per grid ID is kept for
            ' SetGridWrapOrNo.
            If Not thisstyle.setHWeight = "1" Then
                Dim sglen As Integer = 0
                For n = 0 To e.Item.Cells.Count - 1
                    If Not (m_sHiddenCols.Length <> 0 AndAlso inc.pubfunc.f_itemExists(n - miFixCol, m_sHiddenCols, ",")) Then
                        sglen += System.Text.Encoding.Default.GetByteCount(e.Item.Cells(n).Text)
                    End If
                Next
                If sglen > m_hMaxCharCount(TryCast(sender, DataGrid).ID.ToLower) Then
                    m_hMaxCharCount(TryCast(sender, DataGrid).ID.ToLower) = sglen
                End If
            End If
        End If
    End Sub


    '锁定工作项
    Private Sub lockApp(ByVal sender As Object, ByVal e As CommandEventArgs)
        ' Handles the lock/open links added by adjustMenu. The command name only selects the log
        ' text; both call openLock on the record id. Success rebuilds the page and writes the log
        ' entry.
        Dim rcId As String = "", sDesc As String = ""

        Dim resultXml As New System.Xml.XmlDocument
        rcId = e.CommandArgument
        If e.CommandName = "lock" Then '加锁、更新如果可以的话
            sDesc = publicCls.rmFunc(mRm.getString("S00299"), New String() {rcId})
        ElseIf e.CommandName = "open" Then '解锁、更新如果可以的话
            sDesc = publicCls.rmFunc(mRm.getString("S00300"), New String() {rcId})
        End If


        Dim oCase As ESRepCase = New ESRepCase
        oCase.connect(thisConn.m_state)
        ' On failure the error is reported and the object released before leaving, so neither the
        ' rebuild nor the log happens.
        If Not oCase.openLock(rcId, -1) Then errWindow.errDebug(Me, oCase.errNumber + 2147221504, oCase.errDescription, True) : PubWeb.ReleaseComObject(oCase) : Exit Sub
        PubWeb.ReleaseComObject(oCase)

        setdbgrid(Session("repref"))
        ESVbPub.AddLog(thisConn, mRm.getString("S00290") & " - " & mRm.getString("S00301"), sDesc) '"解锁应用系统中的一条结论"
    End Sub

    ''' <summary>
    ''' Handles row commands that carry a work item. redo and undo both first undo the work item;
    ''' redo then sends the parent window to the processing page for that item, while undo rebuilds
    ''' the page and shows a message. delProc removes the processing entry. Header rows, rows
    ''' without a work item and other command names produce no action.
    ''' </summary>
    Private Sub dbGrid0_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dbGrid0.ItemCommand
        If Not (ViewState("thisColIndex") Is Nothing) Then thisColIndex = ViewState("thisColIndex")

        Dim i As DataGridItem = e.Item
        If Not (e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.SelectedItem) Then Exit Sub
        Dim wiId As String = e.Item.Cells(thisColIndex.wiId + miFixCol).Text
        If wiId = "" Or wiId = "&nbsp;" Then Exit Sub
        Dim rcId As String = e.Item.Cells(thisColIndex.rcId + miFixCol).Text

        Dim oESM As ESM = New ESMClass
        oESM.connect(thisConn.m_state, Nothing, 1)

        Select Case e.CommandName
            Case "redo", "undo"
                Dim sSrvUrl As String
                If Not oESM.Undo(wiId, Nothing, Nothing, -1, "", False, Nothing) Then
                    sSrvUrl = "本工作项目下一步已处理，不能撤回。"
                    If oESM.errNumber <> 0 Then sSrvUrl = oESM.errDescription
                    errWindow.errDebug(Me, oESM.errNumber + 2147221504, sSrvUrl, True)
                    PubWeb.ReleaseComObject(oESM)
                    Exit Sub
                End If
                If e.CommandName = "redo" Then
                    sSrvUrl = "main.aspx?repref=" & Session("repref") & "&rcId=" & rcId & "&wiId=" & wiId & "&aepUrl=../Appfunc/rcFrame.aspx" & "&tid=0&flag=" & Session("flag") & "&isReadOnly=0"
                    ' Marks in Session that a work item is being processed before the parent
                    ' window is redirected.
                    Session("dowi") = True
                    errWindow.innerScript(Me, "window.parent.location.href=""" & sSrvUrl & """", "JavaScript", "showMsgClientScript", False, 1)
                Else
                    setdbgrid(Session("repref"))
                    errWindow.innerScript(Me, "MsgBox space(5) & """ & mRm.getString("S00188") & """ & space(15), vbInformation+vbOKOnly,""" & mRm.getString("S00147") & """" & vbCr, "vbscript", "showMsgClientScript", True, 0)
                End If
            Case "delProc"
                If Not oESM.DeleteProc(wiId, Nothing, Nothing) Then
                    errWindow.errDebug(Me, oESM.errNumber + 2147221504, oESM.errDescription, True)
                    PubWeb.ReleaseComObject(oESM)
                    Exit Sub
                End If
                setdbgrid(Session("repref"))
                errWindow.innerScript(Me, "MsgBox space(5) & """ & mRm.getString("S00348") & """ & space(15), vbInformation+vbOKOnly,""" & mRm.getString("S00147") & """" & vbCr, "vbscript", "showMsgClientScript", True, 0)
        End Select

        PubWeb.ReleaseComObject(oESM)
    End Sub

    Private Sub Page_LoadComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LoadComplete
        ' Every postback ends with a full rebuild after the event handlers, so the page shows
        ' current data even when no handler rebound it.
        If IsPostBack Then setdbgrid(Session("repref"))
    End Sub

    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
    End Sub

    ''' <summary>
    ''' Names the fixed column positions 0 to 8 of dbGrid0, in the same order the code addresses
    ''' those columns by number.
    ''' </summary>
    Public Enum colHeader
        chkbox = 0
        rcId = 1
        detail = 2
        proc = 3
        open = 4
        redo = 5
        undo = 6
        update = 7
        delete = 8
    End Enum

End Class
