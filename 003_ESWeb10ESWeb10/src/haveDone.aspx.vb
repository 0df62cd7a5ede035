Imports ESCore11
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml
Imports ESWeb10.ESWeb10.inc


Partial Public Class Appfunc_haveDone
    Inherits ESBasePage


#Region "成员及变量"


    ''' <summary>
    ''' The order matches the grid's first six columns, which are addressed by index here: showGrid
    ''' sets the texts of columns 0 to 5, and adjustMenu and the item handlers clear or hide cells 0
    ''' to 5. Reordering the markup columns means changing all of these together.
    ''' </summary>
    Public Enum colHeader
        detail  '0
        proc    '1
        open    '2
        redo    '3
        undo    '4
        delete  '5

    End Enum

    Dim aepUrl As String
    Dim msOrdByFld As String = ""
    Dim miOrdBy As Long = 0
    ''' <summary>
    ''' 1 opens items in a popup window, and any other value uses a plain link.
    ''' </summary>
    Dim miNoCopy As Integer = 0
    Dim mIMaxLen As Integer = 50 ' 数据超过指定长度，显示时会被限制，超过部分用...代替
    ''' <summary>
    ''' True when the HeaderStyleWrap setting is 0. Header cells get no-wrap only when it is False.
    ''' </summary>
    Dim mbStyleWrap As Boolean = False
    ''' <summary>
    ''' Number of fixed action columns ahead of the data columns. Every offset in thisColIndex
    ''' counts data columns only, so a cell index is always offset + miFixCol. For example, wiId at
    ''' 2 is cell 8.
    ''' </summary>
    Dim miFixCol As Integer = 6

    Dim miTid As Integer = 0 ' 表类型Id, 0为工作项目，即<work>

    ' 详细信息时用到
    Dim varrayList As New ArrayList
    ''' <summary>
    ''' Widest row text per grid, keyed by the grid's lowercase id.
    ''' </summary>
    Dim m_hMaxCharCount As New Hashtable
    Dim m_sHiddenCols As String = "" '用于计算列最大字符数

    Private thisstyle As styleInfo

    Dim m_oTabs As ESxlTables = New ESxlTables
    Dim thisColIndex As colIndex

#End Region


    ' 显示跳转按钮
    Sub ShowButton()

        Me.btnGo.Visible = True

        ' 当前页数
        lblCurPage.Text = ViewState.Item("CurrentPageIndex") + 1

        ' 总页数
        lblPageNum.Text = ViewState.Item("PageCount")

        ' 隐藏前两页的超链接，显示文本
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

        ' 隐藏后两页的超链接，显示文本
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

    Public Sub dataGridSort(ByVal sender As Object, ByVal e As DataGridSortCommandEventArgs)

        Dim s, c As String
        Dim sOrderInfo As String

        sOrderInfo = ViewState("sort" & sender.id)

        ' An empty order string, as set on first load and for each new detail grid, starts with
        ' ascending. Clicking the same field again toggles the direction; a different field
        ' restarts at ascending. For example, "name asc" on name becomes "name desc", and on date
        ' it becomes "date asc".
        If sOrderInfo.ToLower.IndexOf(" desc") = -1 And sOrderInfo.ToLower.IndexOf(" asc") = -1 Then
            c = " asc"
        Else
            s = sOrderInfo.Substring(0, sOrderInfo.LastIndexOf(" "))
            If s = e.SortExpression Then
                If sOrderInfo.ToLower.IndexOf(" asc") = -1 Then
                    c = " asc"
                Else
                    c = " desc"
                End If
            Else
                c = " asc"
            End If
        End If

        ' The key "sort" plus the grid id matches the "sortdbGrid" key that newDetailTable reads
        ' for its grid.
        ViewState("sort" & sender.id) = e.SortExpression & c

        setDbGrid()
    End Sub

    Private Sub btnGo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGo.Click
        If Not IsNumeric(Me.txtCurPage.Text) Then
            Me.txtCurPage.Text = 1
        End If

        ' The typed page is clamped to 1 through PageCount, and the index is stored zero-based.
        ' For example, 7 with 5 pages becomes page 5, index 4.
        If CType(Me.txtCurPage.Text, Object) > ViewState.Item("PageCount") Then
            Me.txtCurPage.Text = ViewState.Item("PageCount")
        ElseIf CDbl(Me.txtCurPage.Text) < 1 Then
            Me.txtCurPage.Text = 1
        End If

        ViewState.Item("CurrentPageIndex") = CDbl(Me.txtCurPage.Text) - 1

        setDbGrid()
    End Sub

    Public Sub PageChange(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)
        Dim arg As String = e.CommandArgument.ToString.ToLower
        Select Case arg
            Case "first"
                ' No bounds check is made here. ShowButton hides first and previous on page 1 and
                ' next and last on the last page, and showGrid clamps an index past the end.
                Me.lblCurPage.Text = 1
            Case "pre"
                Me.lblCurPage.Text = CDbl(Me.lblCurPage.Text) - 1
            Case "next"
                Me.lblCurPage.Text = CDbl(Me.lblCurPage.Text) + 1
            Case "last"
                Me.lblCurPage.Text = Me.ViewState.Item("PageCount")
        End Select

        Me.ViewState.Item("CurrentPageIndex") = CDbl(Me.lblCurPage.Text) - 1

        setDbGrid()
    End Sub

    Protected Sub Page_Init1(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        If Not ViewState("thisColIndex") Is Nothing Then
            thisColIndex = ViewState("thisColIndex")
        End If
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        aepUrl = "../Appfunc/haveDone.aspx"

        If Session("conn") Is Nothing Then
            errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
            If Not mRm Is Nothing Then
                Me.Page.DataBind()
            End If
            Return
        End If

        miNoCopy = publicCls.GetSettings("noCopy", 0)
        mIMaxLen = publicCls.GetSettings("dataMaxLen", 50)
        ' Settings are read again on every request, so changes apply without a new session.
        mbStyleWrap = publicCls.GetSettings("HeaderStyleWrap", 0) = 0

        thisstyle = Session("GridStyleStructure")

        ' On first load, tid and repref come from the query string only when no condition is
        ' passed in, and default to "0" and "".
        If Not IsPostBack Then

            If Not mRm Is Nothing Then
                Me.Page.DataBind()
            End If

            Me.ViewState.Item("CurrentPageIndex") = 0
            ' 阅办查询带入已办的条件,这样返回的标识为1
            Me.ViewState.Item("ifHasCond") = Request.QueryString("ifHasCond")
            If ViewState.Item("ifHasCond") = "" Then
                ' 阅办查询带入已办的条件时，不是从阅办大菜单中带入的信息
                ' 当sefl.ViewState.Item("ifHasCond")=1的时提交查询时，不会调用btnOk_Click
                ' 故在此记录本菜单的<work>信息

                If Not (Request.QueryString("tid") Is Nothing) Then
                    Session("tid") = Request.QueryString("tid")
                Else
                    Session("tid") = "0"
                End If

                If Not (Request.QueryString("repref") Is Nothing) Then
                    Session("repref") = Request.QueryString("repref")
                Else
                    Session("repref") = ""
                End If

            End If

            mainfunc.SaveGrpFilterToSession(Me, Request)

            ' 如果(self.ViewState.Item("ifHasCond")="1")时，Session("DataCond")是由阅办大菜单中代入的，否则是空
            If Me.ViewState.Item("ifHasCond") <> "1" Then
                Session("DataCond") = ""
            End If

            ' Set to an empty string rather than left unset, because the sort helpers read it as a
            ' string.
            Me.ViewState.Item("sortdbGrid1") = ""
            setDbGrid()
        Else
            ' The detail grids are recreated here as well, so that a click on their headers
            ' reaches dataGridSort.
            If Not Session("tid") Is Nothing Then miTid = Session("tid")
            thisColIndex = Me.ViewState.Item("thisColIndex")
            If miTid <> 0 AndAlso Me.dbGrid1.SelectedItem IsNot Nothing AndAlso ESVbPub.getTabs_(Me, m_oTabs, thisConn, Session("repref"), miTid) Then
                For i As Integer = 2 To m_oTabs.Count
                    newDetailTable(m_oTabs.Item(i), Me.dbGrid1.SelectedItem.Cells(thisColIndex.rcId + miFixCol).Text, Me.dbGrid1.SelectedItem.Cells(thisColIndex.wiId + miFixCol).Text, 2, Me.dbGrid1.SelectedItem.Cells(thisColIndex.state1 + miFixCol).Text)
                Next
            End If
        End If

    End Sub

    Public Sub setDbGrid()

        Dim maxRec As Integer
        Dim currentPage As Integer
        Dim selcnt As Integer
        Dim rs As ESCommon.IRecordset
        Dim tab1 As ESCore11.ESxlTable
        Dim cond As String = ""
        Dim WiCommFilter As String
        Dim tCount As Int64 = -1


        Dim tableCount As Integer = 0
        Dim wiCond As String
        Dim repref As String

        ' 过滤字段
        Dim fieldName As String

        publicCls.getOrderInfo(Me.ViewState.Item("sortdbGrid1"), msOrdByFld, miOrdBy)

        If Not Session("tid") Is Nothing Then
            miTid = Session("tid")
        End If

        repref = ""
        repref = Session("repref")

        ' Shown again here, as noData hides it on a request that finds no rows.
        Me.dbGrid1.Visible = True

        ' Item 1 of m_oTabs is the main table. Items 2 and up are shown as detail tables under the
        ' grid.
        If Not ESVbPub.getTabs_(Me, m_oTabs, thisConn, repref, miTid) Then
            GoTo noData
        End If

        ' The detail column is hidden unless a non-work table has more than one table to show.
        Me.dbGrid1.Columns(0).Visible = False

        maxRec = thisstyle.pageSize
        selcnt = 0

        ' 工作项目
        If miTid = 0 Then
            fieldName = ESVbPub.GetShowField(Me, thisConn, "works")

            '----------------------个人组织权限过滤,生成过滤条件-------------------
            WiCommFilter = publicCls.getComFilter(thisConn, Me)
            ' "no" leaves the page as it is, without the reset done under noData. "all" means no
            ' filter.
            If WiCommFilter = "no" Then
                Exit Sub
            ElseIf WiCommFilter = "all" Then
                WiCommFilter = ""
            End If
            Dim wi As New ESWorkItems
            wi.connect(thisConn.m_state)
            ' The recordset holds only the requested page, with 1-based page numbers. The 2
            ' selects completed items.
            rs = wi.GetList(thisConn.m_state.userId, CType(2, CESEnum_wiState), Nothing, maxRec, Me.ViewState.Item("CurrentPageIndex") + 1, fieldName, msOrdByFld, miOrdBy, thisConn.replacerId, selcnt, WiCommFilter, "", 0)

            If wi.errNumber <> 0 Then
                errWindow.errDebug(Me, wi.errNumber - vbObjectError, wi.errDescription, True)
                GoTo noData
            End If
        Else
            wiCond = ""
            ' 阅办查询带入已办的条件时，Session("DataCond")
            ' 中不是查询面板上的条件，而是 995*1003*0*3*3*4*6*位置1
            ' 标识为3，故此时的Session("DataCond") .Datacond中包含汇总信息
            If Me.ViewState.Item("ifHasCond") = "1" Then
                wiCond = m_oTabs.ReplaceFilterFlds(Session("DataCond"), False)
                If m_oTabs.errNumber <> 0 Then
                    errWindow.errDebug(Me, m_oTabs.errNumber - vbObjectError, m_oTabs.errDescription, True)
                    GoTo noData
                End If
            End If

            '----------------------个人组织权限过滤,生成过滤条件-------------------
            fieldName = ESVbPub.GetShowField(Me, thisConn, "work")
            ' Only "no" is tested on this path, and any other value is passed on as returned.
            WiCommFilter = publicCls.getComFilterXml(thisConn, Me)
            If WiCommFilter = "no" Then
                Exit Sub
            End If

            tab1 = m_oTabs.Item(1)
            rs = tab1.GetData(thisConn.m_state.userId, WiCommFilter, "", miTid, maxRec, Me.ViewState.Item("CurrentPageIndex") + 1, wiCond, fieldName, 2, 0, "", cond, msOrdByFld, miOrdBy, selcnt, "")

            If tab1.errNumber <> 0 Then
                errWindow.errDebug(Me, tab1.errNumber - vbObjectError, tab1.errDescription, True)
                GoTo noData
            End If

            If rs.EOF OrElse rs.BOF Then
                rs = Nothing
                GoTo noData
            End If

            If m_oTabs.Count > 1 Then
                Me.dbGrid1.Columns(0).Visible = True
            End If
        End If

        If rs.EOF Then GoTo noData

        ' A zero count from the query falls back to the recordset's own total.
        If selcnt = 0 Then
            selcnt = rs.TotalCount
        End If

        showGrid(dbGrid1, rs, cond, selcnt)
        adjustMenu()


        If Me.panelMain.Controls.Count > 0 Then
            Me.panelMain.Controls.Clear()
        End If

        If m_oTabs.Count <= 1 Then Exit Sub
        If miTid <> 0 And m_oTabs.Count > 1 Then
            ' Every detail table is loaded for the selected row's record id, work item id and
            ' state1.
            For currentPage = 2 To m_oTabs.Count
                tab1 = m_oTabs.Item(currentPage)
                newDetailTable(tab1, Me.dbGrid1.SelectedItem.Cells(thisColIndex.rcId + miFixCol).Text, Me.dbGrid1.SelectedItem.Cells(thisColIndex.wiId + miFixCol).Text, 2, Me.dbGrid1.SelectedItem.Cells(thisColIndex.state1 + miFixCol).Text)

            Next
        End If

subEnd:

        Exit Sub

        '----------------------------------------------------
        ' 出错处理
        '
noData:
        ' The reset leaves the pager showing page 1 of 1 and no rows.
        Me.dbGrid1.Visible = False

        Me.lblRecordNum.Text = 0
        Me.ViewState.Item("PageCount") = 1
        Me.ViewState.Item("CurrentPageIndex") = 0
        ShowButton()

        If panelMain.Controls.Count > 0 Then
            panelMain.Controls.Clear()
        End If

    End Sub

    ' 调整按钮
    Public Sub adjustMenu()

        Dim maxCol As Integer

        Dim row As TableRow

        Dim bCanUndo As Boolean
        Dim bCanRedo As Boolean
        Dim bCanDelete As Boolean
        Dim bCanDelProc As Boolean

        Dim bCanStartProc As Boolean
        Dim bHasProc As Boolean
        Dim ilockState As Integer

        If Me.dbGrid1.Items.Count = 0 Then Exit Sub


        Dim hasDel As Boolean
        Dim hasProc As Boolean
        Dim hasRedo As Boolean
        Dim hasDelProc As Boolean


        ilockState = -1
        hasProc = False
        hasRedo = False
        hasDelProc = False
        hasDel = False

        Dim bFirst As Boolean
        ' The loop walks the grid's rendered rows, including header and footer, so only item rows
        ' are examined.
        For Each row In Me.dbGrid1.Controls(0).Controls
            If Me.thisColIndex.wiId > 0 And thisConn.m_login.isProcessAdmin Then
                maxCol = row.Cells.Count - 1
            End If

            If (CType(row, DataGridItem).ItemType = ListItemType.Item _
                Or CType(row, DataGridItem).ItemType = ListItemType.AlternatingItem) _
                Or CType(row, DataGridItem).ItemType = ListItemType.SelectedItem Then
                bHasProc = False
                bCanRedo = False
                bCanDelProc = False
                bCanDelete = False
                ilockState = CInt(row.Cells(thisColIndex.lockState + miFixCol).Text)

                ' DataGrid renders an empty cell as "&nbsp;", so both forms mean the row has no
                ' work item id and so no process instance.
                bCanStartProc = row.Cells(thisColIndex.wiId + miFixCol).Text <> "" AndAlso row.Cells(thisColIndex.wiId + miFixCol).Text <> "&nbsp;"
                ' Only lock states 0, 3 and 4 allow any action on the row. Any other state leaves
                ' redo, process delete and delete all off.
                bCanUndo = (ilockState = 0 Or ilockState = 3 Or ilockState = 4)

                ' 是否有流程实例
                bHasProc = bCanStartProc
                ' Without a process, delete depends on the CanDelete cell being nonzero. With a
                ' process, redo and process delete are allowed, and delete only when the isFirst
                ' cell is "2".
                If Not bCanStartProc Then
                    If bCanUndo Then
                        bCanDelete = CDbl(row.Cells(thisColIndex.CanDelete + miFixCol).Text) <> 0
                    End If
                ElseIf bCanStartProc Then
                    If bCanUndo Then
                        bCanRedo = True
                        bCanDelProc = True
                        If row.Cells(thisColIndex.isFirst + miFixCol).Text = "2" Then bCanDelete = True
                    End If

                End If
                bFirst = bCanStartProc And thisConn.m_login.isProcessAdmin
                If bFirst And bCanUndo Then
                    Dim delProc As New LinkButton
                    delProc.Attributes.Add("id", "delProc" & CType(row, DataGridItem).ItemIndex.ToString)
                    delProc.Text = (mRm.GetString("S00307"))
                    delProc.CommandName = "delProc"
                    delProc.Attributes.Add("onclick", "javascript:return confirm(""" & mRm.GetString("S00306") & """)")

                    With row.Cells(maxCol).Controls
                        .Clear()
                        .Add(delProc)
                    End With

                    With row.Cells(maxCol).Controls
                        .Clear()
                        .Add(delProc)
                    End With
                End If


                ' The last cell holds the process-delete link and stays hidden. The link is still
                ' rendered with id "delProc" plus the item index.
                If maxCol > 0 Then row.Cells(maxCol).Style.Add("display", "none")
                If Not bHasProc Then
                    row.Cells(1).Controls.Clear()
                Else
                    hasProc = True
                End If
                If Not bCanRedo Then
                    row.Cells(3).Controls.Clear()
                Else
                    hasRedo = True
                End If
                If Not bCanDelProc Then
                    row.Cells(4).Controls.Clear()
                Else
                    hasDelProc = True
                End If

                If Not bCanDelete Then
                    row.Cells(5).Controls.Clear()
                Else
                    hasDel = True
                End If

            End If
        Next

        ' An action column is shown only when at least one row on this page qualifies. Rows that
        ' don't qualify have their link removed above.
        dbGrid1.Columns(1).Visible = hasProc
        dbGrid1.Columns(3).Visible = hasRedo
        dbGrid1.Columns(4).Visible = hasDelProc
        dbGrid1.Columns(5).Visible = hasDel
    End Sub

    Private Sub showGrid(ByVal g As DataGrid, ByRef rs As ESCommon.IRecordset, ByVal hiddenCols As String, ByVal rowCount As Integer)

        Dim i As Integer
        Dim j As Integer, n As Integer
        Dim fldName As String
        Dim thead As String = ""
        Dim maxRec As Integer

        If rs.EOF Then
            Exit Sub
        End If

        ' 生成查询列表
        '
        Try
            thead = ESVbPub.GetHiddenCols(rs, thisColIndex, hiddenCols, True, rowCount)

            ' Saved so that postback handlers can find the hidden id cells. The command handler
            ' reads it back before using any offset.
            Me.ViewState.Item("thisColIndex") = thisColIndex

            Dim dt As DataTable = New Data.DataTable()
            Dim v As DataView

            For i = 0 To rs.FieldCount - 1
                fldName = rs.FieldName(i)
                dt.Columns.Add(fldName)
                dt.Columns.Item(dt.Columns.Count - 1).AllowDBNull = True
                ' Field type 4 becomes a DateTime column. grid_itemDataBound checks the bound
                ' value's type before it shortens midnight times to a date.
                If rs.FieldType(i) = 4 Then
                    dt.Columns.Item(dt.Columns.Count - 1).DataType = System.Type.GetType("System.DateTime")
                End If
            Next

            If thisColIndex.wiId > 0 Then
                CType(g.Columns(1), HyperLinkColumn).DataNavigateUrlField = "_wiId"
                ' 加处理人下拉框
                If thisConn.m_login.isProcessAdmin Then
                    ' Gives process admins an extra trailing cell, which adjustMenu fills with the
                    ' process-delete link.
                    dt.Columns.Add("delProc")
                End If
            End If

            maxRec = thisstyle.pageSize
            Me.lblRecordNum.Text = rowCount
            ' Page count is rows divided by page size, rounded up, and never below 1. For example,
            ' 45 rows at 20 per page gives 3, and 0 rows gives 1.
            ViewState.Item("PageCount") = Math.Max(1, Math.Ceiling(CDbl(Me.lblRecordNum.Text) / maxRec))

            ' If the list has shrunk, for example after a delete on the last page, the index is
            ' pulled back to the last page that still exists.
            If (Me.ViewState.Item("CurrentPageIndex") + 1) > Me.ViewState.Item("PageCount") Then
                Me.ViewState.Item("CurrentPageIndex") = ViewState.Item("PageCount") - 1
            End If


            Dim rp As DataRow
            Dim objValue As Object

            i = 0
            While Not (rs.EOF Or rs.BOF)
                rp = dt.NewRow

                For j = 0 To rs.FieldCount - 1
                    objValue = rs.Fields(j)
                    rp(j) = objValue

                Next
                dt.Rows.Add(rp)
                rs.moveNext()
                i = i + 1
            End While

            v = New DataView(dt)

            n = 2

            With g
                ' The link texts must be set before DataBind, because grid_itemDataBound matches
                ' each link's text against these same resource strings to give it an id.
                CType(.Columns(n - 2), ButtonColumn).Text = mRm.GetString("S00086")
                CType(.Columns(n - 1), HyperLinkColumn).Text = mRm.GetString("S00274")
                CType(.Columns(n), ButtonColumn).Text = mRm.GetString("S00047")
                CType(.Columns(n + 1), ButtonColumn).Text = mRm.GetString("S00089")
                CType(.Columns(n + 2), ButtonColumn).Text = mRm.GetString("S00644")
                CType(.Columns(n + 3), ButtonColumn).Text = mRm.GetString("S00087")

                publicCls.DataStyleSet(g, Me.thisstyle)


                .DataSource = v
                .PageSize = maxRec
                AddHandler .ItemDataBound, New DataGridItemEventHandler(AddressOf grid_itemDataBound)

                ' The width counter is reset before binding, and the hidden-column list is set
                ' before binding, because grid_itemDataBound reads both for each row.
                ' SetGridWrapOrNo then uses the maximum collected during the bind.
                publicCls.InitMaxCharCount(m_hMaxCharCount, .ID)
                m_sHiddenCols = thead

                .DataBind()

                publicCls.SetGridWrapOrNo(g, Me.thisstyle, m_hMaxCharCount(.ID.ToLower))

                If .AllowSorting Then
                    publicCls.setGridHeaderText(g, Me.ViewState.Item("sortdbGrid1"))
                End If

                .Attributes.Add("style", "border:1px;margin-top: 20px;margin-left: 20px;margin-bottom: 10px;border-top:1px #666 solid;border-right:1px #666 solid;border-left:1px #666 solid;")
            End With

        Catch ex As XmlException
            errWindow.errDebug(Me, ex.LineNumber, ex.Message, True)
            Me.lblRecordNum.Text = 0
            Me.ViewState.Item("PageCount") = 1
            Me.ViewState.Item("CurrentPageIndex") = 0

            ShowButton()
            Return

        Catch ex As Exception
            errWindow.errDebug(Me, -3001, ex.Message, True)
            Me.lblRecordNum.Text = 0
            Me.ViewState.Item("PageCount") = 1
            Me.ViewState.Item("CurrentPageIndex") = 0
            ShowButton()
            Return
        End Try

        If thisstyle.turnflag = "1" Then
            ' 设置颜色
            Dim iLow As Integer = g.Items.Count
            For i = 0 To iLow - 1
                If i Mod 2 = 0 Then
                    g.Items(i).BackColor = Color.FromName(thisstyle.turnColor1)
                Else
                    g.Items(i).BackColor = Color.FromName(thisstyle.turnColor2)
                End If
            Next
        End If

        ShowButton()

        ' A row is always selected when there is data, because the detail tables are loaded from
        ' the selected row's cells.
        If g.SelectedIndex = -1 And g.Items.Count > 0 Then
            g.SelectedIndex = 0
        End If


        If g.SelectedIndex > g.Items.Count - 1 Then
            g.SelectedIndex = 0
        End If

        ESVbPub.setGridHiddenCols(g, thead, 0, False)


    End Sub

    Public Sub newDetailTable(ByVal Tab As ESCore11.ESxlTable, ByVal rcId As String, ByVal wiId As String, ByVal state As CESEnum_wiState, ByVal state1 As CESEnum_wiState1)
        Dim v As DataView
        Dim i As Integer
        Dim dt As DataTable
        Dim dg As DataGrid
        Dim lb_title As Label
        Dim dr As DataRow
        Dim rs As ESCommon.IRecordset
        Dim orderinfo As String

        lb_title = New Label
        With lb_title
            .ID = "lbl" & Tab.Id

            .Text = "[ " & IIf(Tab.Alias <> "", Tab.Alias, Tab.Name) & " ]"
            .Font.Bold = True
            .Attributes.Add("align", "left")
            .ForeColor = Color.FromName("#FF9900")
            .Style.Add("margin-left", "40px")
        End With
        panelMain.Controls.Add(lb_title)


        dg = New DataGrid()

        If Me.ViewState.Item("sortdbGrid" & Tab.Id) Is Nothing Then
            Me.ViewState.Item("sortdbGrid" & Tab.Id) = ""
        End If

        orderinfo = Me.ViewState.Item("sortdbGrid" & Tab.Id)

        ' The sort fields are shared with the main grid and get overwritten here. The main list
        ' has already been fetched by this point.
        publicCls.getOrderInfo(orderinfo, msOrdByFld, miOrdBy)

        Dim empty As String = ""
        Dim objEmpty As Integer = 0

        rs = Tab.GetData(thisConn.m_state.userId, Nothing, rcId, miTid, 0, 1, "", "", state, state1, wiId, empty, msOrdByFld, miOrdBy, objEmpty, "")

        If Tab.errNumber <> 0 Then
            errWindow.errDebug(Me, Tab.errNumber - vbObjectError, Tab.errDescription, True)
            ' A detail-table error hides the main grid as well and drops every detail table
            ' already added.
            dbGrid1.Visible = False
            If Me.panelMain.Controls.Count > 0 Then
                Me.panelMain.Controls.Clear()
            End If
            Exit Sub
        End If

        ' The title label is added first and removed again when the table has no rows.
        If rs.EOF OrElse rs.BOF Then

            Me.panelMain.Controls.Remove(lb_title)
            Exit Sub
        End If


        dt = New DataTable

        For i = 0 To rs.FieldCount - 1
            dt.Columns.Add(rs.FieldName(i))

            dt.Columns.Item(dt.Columns.Count - 1).AllowDBNull = True
            If rs.FieldType(i) = 4 Then
                dt.Columns.Item(dt.Columns.Count - 1).DataType = System.Type.GetType("System.DateTime")
            ElseIf rs.FieldType(i) = 3 Then
                dt.Columns.Item(dt.Columns.Count - 1).DataType = System.Type.GetType("System.Double")

            End If

        Next

        While Not (rs.EOF Or rs.BOF)
            dr = dt.NewRow

            For i = 0 To rs.FieldCount - 1
                If IsDBNull(rs.Fields(i)) Then
                    dr(i) = DBNull.Value
                Else
                    ' Values are stored as text and converted to the column type by the DataTable.
                    ' Field type 3 becomes Double and type 4 becomes DateTime.
                    dr(i) = rs.Fields(i).ToString
                End If
            Next
            dt.Rows.Add(dr)
            rs.moveNext()
        End While

        v = New DataView(dt)

        If v.Count = 0 Then

            Exit Sub
        End If


        Try
            With dg
                ' The id "dbGrid" plus the table id is the sender id that dataGridSort uses to
                ' build its ViewState key.
                .ID = "dbGrid" & Tab.Id
                .AllowPaging = False
                .AllowSorting = True
                .AutoGenerateColumns = True
                .EnableViewState = False

                DataStyleSet(dg)
                .CellPadding = 3
                .CellSpacing = 0
                .BorderWidth = Unit.Pixel(1)
                .Width = Unit.Parse("96%")


                .DataSource = v
                AddHandler .ItemDataBound, New DataGridItemEventHandler(AddressOf grid_itemDataBound)

                publicCls.InitMaxCharCount(m_hMaxCharCount, .ID)
                ' Detail grids hide no columns while widths are being counted.
                m_sHiddenCols = empty

                .DataBind()

                If dg.AllowSorting Then
                    publicCls.setGridHeaderText(dg, Me.ViewState.Item("sortdbGrid" & Tab.Id))
                End If

                AddHandler .SortCommand, AddressOf dataGridSort
                .Attributes.Add("style", "margin-top: 5px;margin-bottom: 10px;margin-left:20px;border:1px;border-top:1px #666 solid;border-right:1px #666 solid;border-left:1px #666 solid;")
                publicCls.SetGridWrapOrNo(dg, Me.thisstyle, m_hMaxCharCount(.ID.ToLower))

            End With

        Catch ex As Exception
            errWindow.errDebug(Me, -3001, ex.Message, True)
        End Try


        panelMain.Controls.Add(dg)

        empty = ESVbPub.GetHiddenCols(rs, thisColIndex, empty, False, 0)
        If empty.Length > 0 Then
            ESVbPub.setGridHiddenCols(dg, empty, 0, False)
        End If


    End Sub

    Private Sub dbGrid1_ItemCommand(ByVal source As Object, ByVal e As DataGridCommandEventArgs) Handles dbGrid1.ItemCommand
        Dim wiId As String, rcId As String
        Dim resstr As String
        Dim bRet As Boolean

        Dim gotoUrl As String
        Dim js As String
        Dim jsDel As String
        Dim jsDelProc As String
        Dim thisM As ESCore11.ESM

        ' The column map saved by showGrid is restored from ViewState before the hidden id cells
        ' are read.
        If Not Me.ViewState.Item("thisColIndex") Is Nothing Then
            thisColIndex = Me.ViewState.Item("thisColIndex")
        End If


        wiId = e.Item.Cells(thisColIndex.wiId + miFixCol).Text

        thisM = New ESM
        thisM.connect(thisConn.m_state, Nothing, 1)

        rcId = e.Item.Cells(thisColIndex.rcId + miFixCol).Text
        Select Case e.CommandName
            Case "redo", "undo"
                ' Redo and undo both take the item back first. Redo then opens it for editing;
                ' undo only refreshes the list.
                If Not thisM.Undo(wiId, Nothing, Nothing, True, "", False, Nothing) Then
                    ' Used when Undo fails without an error number.
                    resstr = "本工作项目下一步已处理，不能撤回。"
                    If thisM.errNumber <> 0 Then
                        resstr = thisM.errDescription
                    End If
                    errWindow.errDebug(Me, thisM.errNumber - vbObjectError, resstr, True)
                    Return
                End If
                If e.CommandName = "redo" Then
                    ' Opens the item editable, with isReadOnly=0, and aepUrl points back to this
                    ' page.
                    gotoUrl = "main.aspx?repref=" & Session("repref") & "&rcId=" & rcId & "&wiId=" & wiId & "&aepUrl=" & aepUrl & "&tid=" & Session("tid") & "&isReadOnly=0"
                    Session("dowi") = True
                    ' Response.Redirect ends the response here.
                    Me.Response.Redirect(gotoUrl)
                    Return
                Else
                    Me.setDbGrid()
                    ' Client-side VBScript message box shown after the refreshed list.
                    js = "MsgBox space(5) & """ & mRm.GetString("S00188") & """ & space(15), vbInformation+vbOKOnly,""" & mRm.GetString("S00147") & """" & vbCr

                    errWindow.innerScript(Me, js, "vbscript", "showMsgClientScript", True, 0)

                End If

            Case "delete"
                ' Deletion is done through RepearWorkItem. The default message is kept only when
                ' no error number is set.
                bRet = thisM.RepearWorkItem(wiId, True, "")

                resstr = "本工作项目下一步已处理，不能删除。"
                If thisM.errNumber <> 0 Then
                    resstr = thisM.errDescription
                End If
                If Not bRet Then
                    errWindow.errDebug(Me, thisM.errNumber - vbObjectError, resstr, True)
                    Return
                Else
                    Me.setDbGrid()

                    jsDel = "MsgBox space(5) & """ & mRm.GetString("S00188") & """ & space(15), vbInformation+vbOKOnly,""" & mRm.GetString("S00147") & """" & vbCr

                    errWindow.innerScript(Me, jsDel, "vbscript", "showMsgClientScript", True, 0)

                End If


            Case "delProc"
                If Not thisM.DeleteProc(wiId, Nothing, Nothing) Then
                    errWindow.errDebug(Me, thisM.errNumber - vbObjectError, thisM.errDescription, True)
                    Return
                End If

                Me.setDbGrid()

                jsDelProc = "MsgBox space(5) & """ & mRm.GetString("S00348") & """ & space(15), vbInformation+vbOKOnly,""" & mRm.GetString("S00147") & """" & vbCr

                errWindow.innerScript(Me, jsDelProc, "vbscript", "showMsgClientScript", True, 0)

        End Select

    End Sub

    Private Sub dbgrid1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dbGrid1.SelectedIndexChanged
        setDbGrid()
    End Sub

    Private Sub dbGrid1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dbGrid1.ItemDataBound

        Dim aepUrl As String


        ' The action cells are hidden with CSS rather than Visible, so they still render and keep
        ' the link ids set in grid_itemDataBound.
        If CType(sender, DataGrid).ID.ToLower = "dbgrid1" Then
            e.Item.Cells(5).Style.Add("display", "none")
        End If

        If CType(sender, DataGrid).ID.ToLower = "dbgrid1" Then
            e.Item.Cells(3).Style.Add("display", "none")
        End If

        If CType(sender, DataGrid).ID.ToLower = "dbgrid1" Then
            e.Item.Cells(4).Style.Add("display", "none")
        End If

        If CType(sender, DataGrid).ID.ToLower = "dbgrid1" Then
            e.Item.Cells(0).Style.Add("display", "none")
        End If

        If CType(sender, DataGrid).ID.ToLower = "dbgrid1" Then
            e.Item.Cells(1).Style.Add("display", "none")
        End If


        e.Item.Cells(e.Item.Cells.Count - 1).Style.Add("display", "none")

        If Not (e.Item.ItemType = ListItemType.AlternatingItem _
          Or e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.SelectedItem) Then

        Else
            ' This runs during binding, before adjustMenu clears cells, so each action cell still
            ' holds its link. The cast needs the columns to render as LinkButtons.
            CType((e.Item.Cells(3).Controls.Item(0)), LinkButton).Attributes.Add("onclick", "javascript:return confirm(""" & mRm.GetString("S00304") & """)")
            CType((e.Item.Cells(4).Controls.Item(0)), LinkButton).Attributes.Add("onclick", "javascript:return confirm(""" & mRm.GetString("S00305") & """)")
            CType((e.Item.Cells(5).Controls.Item(0)), LinkButton).Attributes.Add("onclick", "javascript:return confirm(""" & mRm.GetString("S00213") & """)")


            ' The view link opens the item read-only. When there is no session repref, it uses the
            ' row's value at ViewState RepRefColIndex.
            aepUrl = "main.aspx?repref=" & IIf(Session("repref") = "", e.Item.Cells(Me.ViewState.Item("RepRefColIndex") + miFixCol).Text, Session("repref")) & "&rcId=" & e.Item.Cells(thisColIndex.rcId + miFixCol).Text & "&wiId=" & e.Item.Cells(thisColIndex.wiId + miFixCol).Text & "&flag=" & Session("flag") & "&aepUrl=rcFrame.aspx" & "&isReadOnly=1"

            ' With noCopy set to 1 the item opens in a popup window and the href is "#". Otherwise
            ' it is a plain link to a new window.
            If (miNoCopy = 1) Then  ' 允许copy

                With CType((e.Item.Cells(2).Controls.Item(0)), LinkButton).Attributes
                    .Remove("href")
                    .Add("href", "#")
                    .Remove("target")
                    .Add("target", "_self")
                    .Remove("onclick")
                    .Add("onclick", "javascript:window.open('" & aepUrl & "', 'answer', 'scrollbars=1,directories=no,location=no,menubar=no,resizable=1,status=no,toolbar=no');")
                End With

            Else

                With CType((e.Item.Cells(2).Controls.Item(0)), LinkButton).Attributes
                    .Remove("href")
                    .Add("href", aepUrl)
                    .Remove("target")
                    .Add("target", "_blank")

                End With
            End If
        End If


    End Sub

    Private Sub grid_itemDataBound(ByVal sender As Object, ByVal e As DataGridItemEventArgs)

        Dim i As Int64
        Dim iItems As Long
        Dim strTd As String
        Dim actionCol As Integer
        Dim colLen As Integer

        iItems = e.Item.Cells.Count
        For i = 0 To iItems - 1
            With e.Item.Cells(i)

                .Style.Add("font-size", thisstyle.HbgFontSize.ToString)
                .Style.Add("color", thisstyle.HbgFontColor)

                If .Controls.Count > 0 Then
                    ' Links get ids such as "openLnk3" or "reDo3", with the item index, based on
                    ' their text. Only links whose text equals one of the resource strings get an
                    ' id.
                    If String.Compare(.Controls(0).GetType.Name, "linkbutton", True) = 0 Or String.Compare(.Controls(0).GetType.Name, "datagridlinkbutton", True) = 0 Then

                        CType(.Controls(0), LinkButton).Style.Add("font-size", thisstyle.HbgFontSize.ToString)
                        CType(.Controls(0), LinkButton).Style.Add("color", thisstyle.HbgFontColor)

                        strTd = CType(.Controls(0), LinkButton).Text

                        If strTd = mRm.GetString("S00047") Then
                            CType(.Controls(0), LinkButton).Attributes.Add("id", "openLnk" & e.Item.ItemIndex.ToString)
                        ElseIf strTd = mRm.GetString("S00089") Then
                            CType(.Controls(0), LinkButton).Attributes.Add("id", "reDo" & e.Item.ItemIndex.ToString)
                        ElseIf strTd = mRm.GetString("S00644") Then
                            CType(.Controls(0), LinkButton).Attributes.Add("id", "unDo" & e.Item.ItemIndex.ToString)
                        ElseIf strTd = mRm.GetString("S00087") Then
                            CType(.Controls(0), LinkButton).Attributes.Add("id", "delete" & e.Item.ItemIndex.ToString)
                        ElseIf strTd = mRm.GetString("S00086") Then
                            CType(.Controls(0), LinkButton).Attributes.Add("id", "detail" & e.Item.ItemIndex.ToString)
                        ElseIf strTd = mRm.GetString("S00307") Then
                            CType(.Controls(0), LinkButton).Attributes.Add("id", "delProc" & e.Item.ItemIndex.ToString)
                        End If
                    ElseIf String.Compare(.Controls(0).GetType.Name, "HyperLink", True) = 0 Then

                        CType(.Controls(0), HyperLink).Style.Add("font-size", thisstyle.HbgFontSize.ToString)
                        CType(.Controls(0), HyperLink).Style.Add("color", thisstyle.HbgFontColor)
                        strTd = CType(.Controls(0), HyperLink).Text
                        If strTd = mRm.GetString("S00274") Then
                            CType(.Controls(0), HyperLink).Attributes.Add("id", "proc" & e.Item.ItemIndex.ToString)

                        End If
                    End If
                End If
            End With
        Next

        ' A row with no data item is the header or footer. It gets the header font, and no-wrap
        ' when mbStyleWrap is off.
        If e.Item.DataItem Is Nothing Then

            iItems = e.Item.Cells.Count

            For i = 0 To iItems - 1
                With e.Item.Cells(i)

                    .Style.Add("font-size", thisstyle.thbgFontSize.ToString)
                    .Style.Add("color", thisstyle.thbgFontColor)

                    If .Controls.Count > 0 Then
                        If String.Compare(.Controls(0).GetType.Name, "linkbutton", True) = 0 Or String.Compare(.Controls(0).GetType.Name, "datagridlinkbutton", True) = 0 Then
                            CType(.Controls(0), LinkButton).Style.Add("font-size", thisstyle.thbgFontSize.ToString)
                            CType(.Controls(0), LinkButton).Style.Add("color", thisstyle.thbgFontColor)

                        ElseIf String.Compare(.Controls(0).GetType.Name, "HyperLink", True) = 0 Then
                            CType(.Controls(0), HyperLink).Style.Add("font-size", thisstyle.thbgFontSize.ToString)
                            CType(.Controls(0), HyperLink).Style.Add("color", thisstyle.thbgFontColor)
                        End If
                    End If
                End With
            Next i


            ' thead

            ' 这种不自动换行，表头与内容对齐
            '
            If Not mbStyleWrap Then
                iItems = e.Item.Cells.Count

                For i = 0 To iItems - 1
                    With e.Item.Cells(i)
                        .Attributes.Remove("nowrap")
                        .Attributes.Add("nowrap", "nowrap")
                    End With
                Next i
            End If
            Exit Sub
        End If


        Dim str As String
        Dim iFix As Integer = TryCast(sender, DataGrid).Columns.Count

        iItems = e.Item.Cells.Count
        ' Data cells start after the grid's fixed columns (none in a detail grid), so the bound
        ' value is read at i - iFix.
        For i = iFix To iItems - 1
            With e.Item.Cells(i)
                If .Visible Then
                    str = .Text.Trim
                    If str = "" Then
                        Continue For
                    End If

                    If IsDate(str) And e.Item.DataItem(CInt(i - iFix)).GetType.ToString.ToLower = "system.datetime" Then
                        ' 日期时间
                        If Hour(CDate(str)) = 0 And Minute(CDate(str)) = 0 And Second(CDate(str)) = 0 Then
                            .Text = CDate(str).ToShortDateString
                        End If
                    ElseIf Len(str) > mIMaxLen And mIMaxLen > 0 Then
                        e.Item.Cells(i).Text = Left(str, mIMaxLen) & " ..."
                    End If

                End If

            End With
        Next i

        '-----------------------
        ' 设置行的颜色
        With e.Item
            ' With alternating colours on, showGrid colours the rows after binding and no hover
            ' script is added.
            If thisstyle.turnflag = "1" Then

            Else

                If (e.Item.ItemType = ListItemType.AlternatingItem _
                 Or e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.SelectedItem) Then

                    ' When the selected and hover colours differ, the script leaves a row alone
                    ' while it has the selected colour. Otherwise mouse-out restores the item
                    ' colour on every row except the selected one, or row 0 when none is selected.
                    If Not (thisstyle.thselBgColor.Trim.ToLower = thisstyle.thoverColor.Trim.ToLower) Then
                        .Attributes.Add("onmouseover", "if('" & thisstyle.thselBgColor.Trim.ToLower & "'!=this.style.backgroundColor){this.style.backgroundColor='" & thisstyle.thoverColor & "'}")
                        .Attributes.Add("onmouseout", "if('" & thisstyle.thselBgColor.Trim.ToLower & "'!=this.style.backgroundColor){this.style.backgroundColor='" & thisstyle.thoutColor & "'}")

                    Else
                        .Attributes.Add("onmouseover", "this.style.backgroundColor='" & thisstyle.thoverColor & "'")
                        actionCol = dbGrid1.SelectedIndex
                        If actionCol < 0 Then
                            actionCol = 0
                        End If
                        If actionCol <> e.Item.ItemIndex Then
                            .Attributes.Add("onmouseout", "this.style.backgroundColor='" & thisstyle.HbgColor & "'")
                        End If
                    End If
                End If

            End If

        End With


        ' 自适应列宽 
        If Not thisstyle.setHWeight = "1" Then
            colLen = 0
            For i = 0 To iItems - 1

                ' 隐藏的列
                If m_sHiddenCols.Length <> 0 Then
                    If pubfunc.f_itemExists(CStr(i - miFixCol), m_sHiddenCols, ",") Then
                        Continue For
                    End If
                End If


                ' Row width is the byte count of the visible cells' text in the system default
                ' encoding. The largest row per grid is kept under the grid's lowercase id.
                colLen = colLen + System.Text.Encoding.Default.GetByteCount(e.Item.Cells(i).Text)

            Next

            If colLen > m_hMaxCharCount.Item(TryCast(sender, DataGrid).ID.ToLower) Then
                m_hMaxCharCount.Item(TryCast(sender, DataGrid).ID.ToLower) = colLen
            End If

        End If

    End Sub

    Private Sub btnGotoCond_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGotoCond.Click

        ' Without a repref the work-item condition page is used. Otherwise the data condition page
        ' is used, with a return address back here.
        If Session("repref") = "" Then
            Response.Redirect("DoWiCond.aspx")
        Else

            Response.Redirect("dataCond.aspx?aepUrl=" & aepUrl)

        End If
    End Sub

    Public Sub DataStyleSet(ByVal g As DataGrid)

        With g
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
                ' When underline is off, a CSS class removes it instead of setting Font.Underline
                ' to False.
                .HeaderStyle.CssClass = "delUnderline"
            End If

            If thisstyle.setStrikeout = 1 Then
                .HeaderStyle.Font.Strikeout = True
            Else
                .HeaderStyle.Font.Strikeout = False
            End If

            ' Unit.Parse throws on a malformed height. showGrid's Catch then resets paging to page
            ' 1 of 1.
            .HeaderStyle.Height = Unit.Parse(thisstyle.theight)

            If thisstyle.setClrj = 1 Then
                .HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            Else
                .HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            End If


            .ItemStyle.BackColor = Color.FromName(thisstyle.HbgColor)
            .ItemStyle.ForeColor = Color.FromName(thisstyle.HbgFontColor)
            .ItemStyle.Font.Name = thisstyle.HbgFontName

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
                .ItemStyle.HorizontalAlign = HorizontalAlign.Center
            Else
                .ItemStyle.HorizontalAlign = HorizontalAlign.Left
            End If

            .ItemStyle.Height = Unit.Parse(thisstyle.Htheight)

        End With
    End Sub

    ''' <summary>
    ''' On every postback the grid is rebuilt after the event handlers have run. Handlers that
    ''' already called setDbGrid therefore bind twice, and the detail grids in panelMain are created
    ''' again from the current selection.
    ''' </summary>
    Private Sub Page_LoadComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LoadComplete
        If IsPostBack Then
            Me.setDbGrid()
        End If
    End Sub
End Class
