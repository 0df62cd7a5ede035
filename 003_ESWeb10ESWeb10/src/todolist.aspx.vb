' Lists the signed-in user's pending work items in a paged DataGrid and builds one sortable detail
' grid per extra table for the selected row, inside panelMain. On first load, Page_Load copies
' query-string choices into Session and ViewState, then setDbGrid fetches one page. It gets that
' page from ESWorkItems when tid1 is -1, and otherwise from the first table returned by getTabs_.
' showGrid copies the recordset into a DataTable and binds it, and adjustMenu and maskWi_wait then
' decorate the rows. State shared across requests lives in the ViewState keys CurrentPageIndex,
' PageCount, thisColIndex and sortdbGrid<id>, and in the Session keys tid1, repref, DataCond and
' grpFilter. Pager, sort, row and batch handlers change that state and call setDbGrid, and
' Page_LoadComplete rebinds once more after every postback.
Imports System.Web
Imports ESWeb10.ESWeb10.inc
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.UI
Imports System.Data.OleDb
Imports ESSa11
Imports System.Data
Imports System.Text
Imports System.Xml
Imports Microsoft.Web.UI

''' <summary>
''' Cells 0 to 4 of each row are the design-time columns indexed by colHeader. Fields bound from the
''' recordset follow them, so a field's cell index is its thisColIndex position plus miFixCol.
''' </summary>
Public Class Main_todolist
    Inherits ESBasePage

    'WEB 窗体设计器所必需的
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    Protected WithEvents btnGotoCond As System.Web.UI.WebControls.LinkButton
    Protected WithEvents btnBatchDowi As System.Web.UI.WebControls.LinkButton
    Protected WithEvents dbGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblRecordNum As System.Web.UI.WebControls.Label
    Protected WithEvents btnFirst As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lblFirst As System.Web.UI.WebControls.Label
    Protected WithEvents btnPre As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lblPre As System.Web.UI.WebControls.Label
    Protected WithEvents btnNext As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lblNext As System.Web.UI.WebControls.Label
    Protected WithEvents btnLast As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lblLast As System.Web.UI.WebControls.Label
    Protected WithEvents lblCurPage As System.Web.UI.WebControls.Label
    Protected WithEvents lblPageNum As System.Web.UI.WebControls.Label
    Protected WithEvents txtCurPage As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnGo As System.Web.UI.WebControls.Button
    Protected WithEvents panelMain As System.Web.UI.WebControls.Panel
    Private aepUrl As String
    ''' <summary>
    ''' The main grid and every detail grid parse their sort strings into this field and miOrdBy
    ''' through getOrderInfo, and then pass them to the data calls. Each grid overwrites the values
    ''' left by the previous one.
    ''' </summary>
    Private msOrdByFld As String = ""
    Private miOrdBy As Long = 0

    ''' <summary>
    ''' This holds the number of design-time columns. showGrid resets it to g.Columns.Count after
    ''' binding. For example, with five fixed columns and thisColIndex.wiId = 2, the work-item id is
    ''' read from Cells(7).
    ''' </summary>
    Private miFixCol As Integer = 5

    ''' <summary>
    ''' These values are the positions of the template columns in dbGrid1.Columns: checkbox 0,
    ''' detail 1, dowi 2, proc 3, undo 4.
    ''' </summary>
    Private Enum colHeader
        chkbox = 0
        undo = 4
        detail = 1
        proc = 3
        dowi = 2
    End Enum

    ''' <summary>
    ''' This is copied from Session("tid1"). A value of -1 makes setDbGrid use the ESWorkItems list.
    ''' A value above 0 shows the checkbox column and the batch button.
    ''' </summary>
    Private miTid As Integer = -1
    Private mbStyleWrap As Boolean = False
    ''' <summary>
    ''' grid_itemDataBound cuts cell text longer than this to this many characters. A value of 0 or
    ''' less turns truncation off.
    ''' </summary>
    Private mIMaxLen As Integer = 50
    ''' <summary>
    ''' The keys are lower-case grid IDs. Each value is the largest byte count of one row's visible
    ''' cell text, reset by InitMaxCharCount before DataBind and read by SetGridWrapOrNo afterwards.
    ''' </summary>
    Private m_hMaxCharCount As New Collections.Hashtable
    ''' <summary>
    ''' This is set just before each DataBind so that grid_itemDataBound, which receives only event
    ''' arguments, knows which data columns to leave out of the width count.
    ''' </summary>
    Private m_sHiddenCols As String = ""
    Private thisstyle As inc.styleInfo
    ''' <summary>
    ''' getTabs_ fills this collection. Item 1 feeds the main grid, and items 2 to Count each get a
    ''' detail grid.
    ''' </summary>
    Private m_oTabs As ESCore11.ESxlTables = New ESCore11.ESxlTablesClass

    Protected WithEvents fresh As System.Web.UI.HtmlControls.HtmlInputHidden

    ''' <summary>
    ''' This holds the field positions (wiId, rcId, state1, isFirst, dlDate) used to find cells.
    ''' showGrid stores it in ViewState right after GetHiddenCols, so postback handlers can read
    ''' cells before the grid is rebound.
    ''' </summary>
    Private thisColIndex As colIndex

    ''' <summary>
    ''' btnBatchDowi_Click sets these three counters: lNum is the number of ticked rows, lDealNum
    ''' the number of ids left after CheckOut, and lNoNum the difference between them.
    ''' </summary>
    Public lNum As Long
    Public lNoNum As Long
    Public lDealNum As Long

    ''' <summary>
    ''' Refreshes the pager from ViewState. CurrentPageIndex is zero-based, while the label shows a
    ''' one-based page number.
    ''' </summary>
    Private Sub ShowButton()

        Me.btnGo.Visible = True
        '设置“到第几页”输入框的默认值
        Me.lblCurPage.Text = Me.ViewState("CurrentPageIndex") + 1
        '设置“共几页”的信息
        Me.lblPageNum.Text = Me.ViewState("PageCount")

        ' On page 1, plain labels replace the first and previous links so they cannot be clicked.
        If Me.lblCurPage.Text = 1 Then
            '如果当前页码为1，则隐藏“第一页面”、“上一页”链接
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

        ' When there is only one page, both branches take their label side, and all four links are
        ' hidden.
        If Me.lblCurPage.Text = Me.lblPageNum.Text Then
            '如果当前页码数等于页码数，则隐藏“下一页”、“最后一页”链接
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
    ''' Each grid has its own sort string in ViewState("sort" &amp; grid ID). For detail grids this
    ''' is "sortdbGrid" &amp; Tab.Id, the same key newDetailTable reads. Clicking the field already
    ''' sorted flips its direction, and any other field starts ascending. For example, "name asc"
    ''' followed by a click on name becomes "name desc", while a click on date gives "date asc". An
    ''' empty string also gives ascending. setDbGrid then rebinds every grid with the new order.
    ''' </summary>
    Public Sub dataGridSort(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs)
        Dim sSortNow As String = ViewState("sort" & sender.id)
        Dim sFN, sOrder As String
        If sSortNow.ToLower.IndexOf(" desc") = -1 And sSortNow.ToLower.IndexOf(" asc") = -1 Then
            sOrder = " asc"
        Else
            ' The field name is the text before the last space.
            sFN = sSortNow.Substring(0, sSortNow.LastIndexOf(" "))
            If sFN = e.SortExpression Then
                If sSortNow.ToLower.IndexOf(" asc") = -1 Then
                    sOrder = " asc"
                Else
                    sOrder = " desc"
                End If
            Else
                sOrder = " asc"
            End If
        End If
        ViewState("sort" & sender.id) = e.SortExpression & sOrder
        setDbGrid()
    End Sub

    ''' <summary>
    ''' Clamps the typed page number into 1..PageCount before storing it zero-based. For example,
    ''' with PageCount 4, typing 9 stores 3, and typing a non-number stores 0.
    ''' </summary>
    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click
        If Not IsNumeric(txtCurPage.Text) Then
            txtCurPage.Text = 1
        End If
        If txtCurPage.Text > ViewState("PageCount") Then
            txtCurPage.Text = ViewState("PageCount")
        ElseIf txtCurPage.Text < 1 Then
            txtCurPage.Text = 1
        End If
        ViewState("CurrentPageIndex") = txtCurPage.Text - 1
        '重新绑定数据，以便页面上显示出各页码的信息
        setDbGrid()

    End Sub

    ''' <summary>
    ''' Works from the page number shown in lblCurPage, which is one-based, and stores it back
    ''' zero-based. For example, a shown page of 3 and "next" give CurrentPageIndex 3.
    ''' </summary>
    Public Sub PageChange(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)

        Select Case e.CommandArgument.ToString.ToLower
            Case "first"
                lblCurPage.Text = 1
            Case "pre"
                lblCurPage.Text -= 1
            Case "next"
                lblCurPage.Text += 1
            Case "last"
                lblCurPage.Text = ViewState("PageCount")
        End Select
        ViewState("CurrentPageIndex") = lblCurPage.Text - 1

        '重新绑定数据，以便页面上显示出各页码的信息
        setDbGrid()

    End Sub

    ''' <summary>
    ''' DataSource is the DataTable that showGrid assigned, so it is cleared and disposed through
    ''' late binding before the grid itself.
    ''' </summary>
    Protected Sub Page_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If Not dbGrid1.DataSource Is Nothing Then
            dbGrid1.DataSource.clear()
            dbGrid1.DataSource.dispose()
        End If

        dbGrid1.Dispose()
    End Sub

    Protected Sub Page_Init1(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        If Not ViewState("thisColIndex") Is Nothing Then
            Me.thisColIndex = ViewState("thisColIndex")
        End If
    End Sub
    ''' <summary>
    ''' Without a connection in Session, the page shows an error and does no data work.
    ''' </summary>
    Protected Sub Page_Load1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Session("conn") Is Nothing Then
            errWindow.errDebug(Me, 3859, Resources.res.S00272, True)
            If Not mRm Is Nothing Then
                Me.Page.DataBind()
            End If
            Exit Sub
        End If
        If Not ViewState("thisColIndex") Is Nothing Then
            Me.thisColIndex = ViewState("thisColIndex")
        End If
        aepUrl = "../Main/todolist.aspx"

        mIMaxLen = publicCls.GetSettings("dataMaxLen", 50)
        ' A HeaderStyleWrap setting of 0 makes this True, and then grid_itemDataBound adds no
        ' nowrap to header cells. Any other setting forces headers onto one line.
        mbStyleWrap = publicCls.GetSettings("HeaderStyleWrap", 0) = 0
        '使用Session("GridStyleStructure")，减轻了服务器的计算量
        Me.thisstyle = Session("GridStyleStructure")

        Session("lastTime") = Now

        If Not IsPostBack Then
            If Not mRm Is Nothing Then
                Me.Page.DataBind()
            End If

            ' ifHasCond is kept in ViewState so that later postbacks still know whether a data
            ' condition applies.
            If Not Request.QueryString("ifHasCond") Is Nothing Then
                Me.ViewState("ifHasCond") = Request.QueryString("ifHasCond")
            Else
                Me.ViewState("ifHasCond") = ""
            End If

            ' Only a plain entry resets tid1 and repref. When ifHasCond is present, the values
            ' already in Session are kept.
            If Me.ViewState("ifHasCond") = "" Then  '不是从datacond.aspx提交时，清空
                If Not Request.QueryString("tid1") Is Nothing Then
                    Session("tid1") = Request.QueryString("tid1")
                Else
                    Session("tid1") = "-1"
                End If
                If Not Request.QueryString("repref") Is Nothing Then
                    Session("repref") = Request.QueryString("repref")
                Else
                    Session("repref") = ""
                End If
            End If
            If Session("repref") = "" Then
                btnGotoCond.Visible = False
            Else
                btnGotoCond.Visible = True
            End If
            ' The batch button appears only for a positive table id, matching the checkbox column
            ' that setDbGrid shows under the same rule.
            If Session("tid1") > 0 Then
                btnBatchDowi.Visible = True
            Else
                btnBatchDowi.Visible = False
            End If
            inc.mainfunc.SaveGrpFilterToSession(Me, Request)
            ' setDbGrid applies Session("DataCond") only when ifHasCond is "1", so in every other
            ' case the condition is cleared here.
            If Me.ViewState("ifHasCond") <> "1" Then
                Session("DataCond") = ""
            End If

            ' Sorting and paging start fresh on first load, before the first bind.
            Me.ViewState("sortdbGrid1") = ""
            Me.ViewState("CurrentPageIndex") = 0

            setDbGrid()

            ' A second GetList call, with flag 1 and zero page arguments, is used only for its row
            ' count. A count above zero triggers an alert with that number and switches the parent
            ' frames to Doing.aspx.
            Dim m As ESCore11.ESWorkItems
            m = New ESCore11.ESWorkItems
            m.connect(thisConn.m_state)
            Dim oWis As ESCommon.IRecordset
            oWis = m.GetList(thisConn.m_state.userId, 1, Nothing, 0, 0, "", "", 0, 0, 0, "", "", 0)
            If m.errNumber <> 0 Then
                errWindow.errDebug(Me, m.errNumber - -2147221504, m.errDescription, True)
                PubWeb.ReleaseComObject(m)
                Exit Sub
            End If
            ' This local variable hides the public lNum field, so the field is left unchanged
            ' here.
            Dim lNum As Long = oWis.RowCount
            PubWeb.ReleaseComObject(oWis)
            If lNum > 0 Then
                Dim script As String = "alert('" & publicCls.rmFunc(Resources.res.S00308, lNum) & "');"
                script = script & "window.parent.main.location.href='../Appfunc/Doing.aspx';var tree=window.parent.leftFrame.document.getElementById(""tvTreeView"");tree.style.height=document.body.clientHeight;tree.selectedNodeIndex=""2"";"
                errWindow.innerScript(Me, script, "JavaScript", "gotoDoing", False, 1)
            End If
            PubWeb.ReleaseComObject(m)
        Else
            ' Collects the indexes of ticked rows into a string such as ",0,3". Splitting that
            ' gives {"", "0", "3"}, which is why the re-tick loop starts at element 1.
            Dim i As Integer, sCheckBoxIndexs As String = ""
            Dim ia() As String = {}
            If dbGrid1.Items.Count > 0 Then
                For i = 0 To dbGrid1.Items.Count - 1
                    If TryCast(dbGrid1.Items(i).Cells(colHeader.chkbox).Controls(0), HtmlInputCheckBox).Checked Then
                        sCheckBoxIndexs = sCheckBoxIndexs & "," & i.ToString()
                    End If
                Next
            End If
            If sCheckBoxIndexs.Length > 0 Then
                ia = sCheckBoxIndexs.Split(",")
            End If
            If ia.Length > 1 Then
                Dim j As Integer
                For i = 1 To ia.Length - 1
                    j = ia(i)
                    TryCast(dbGrid1.Items(j).Cells(colHeader.chkbox).Controls(0), HtmlInputCheckBox).Checked = True
                Next
            End If
            ' The detail grids are recreated here as well, so that a click on their headers
            ' reaches dataGridSort.
            If Not Session("tid1") Is Nothing Then miTid = Session("tid1")
            ' Rebuilds the detail grids for the selected row during Load, using its rcId, wiId and
            ' state1 cells, so their SortCommand events can be raised. This happens only when a
            ' row is selected and getTabs_ succeeds.
            If miTid <> 0 AndAlso dbGrid1.SelectedItem IsNot Nothing AndAlso getTabs_(Me, m_oTabs, thisConn, Session("repref"), miTid) Then
                For iCount As Integer = 2 To m_oTabs.Count
                    newDetailTable(m_oTabs.Item(iCount), dbGrid1.SelectedItem.Cells(thisColIndex.rcId + miFixCol).Text, dbGrid1.SelectedItem.Cells(thisColIndex.wiId + miFixCol).Text, 0, dbGrid1.SelectedItem.Cells(thisColIndex.state1 + miFixCol).Text)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Central rebind. It reads the sort, loads the tables, fetches page CurrentPageIndex + 1 with
    ''' pageSize rows, binds, and then rebuilds the detail grids. Every failure or empty result goes
    ''' to gotoerr, which hides the grid and resets the pager to a single empty page.
    ''' </summary>
    Public Sub setDbGrid()
        Dim tmpData As ESCommon.IRecordset = Nothing
        Dim sHiddenCols As String = ""
        Dim pageCount As Long = -1
        Dim iCount As Integer = 0
        Dim sOrderBy As String
        '从viewstate中获取排序信息
        sOrderBy = ViewState("sortdbGrid1")

        getOrderInfo(sOrderBy, msOrdByFld, miOrdBy)

        If Not Session("tid1") Is Nothing Then
            miTid = Session("tid1")
        End If
        Dim rtid As String = ""
        rtid = Session("repref")

        dbGrid1.Visible = True
        If getTabs_(Me, m_oTabs, thisConn, rtid, miTid) = False Then
            GoTo gotoerr
        End If
        ' The checkbox and detail columns start hidden. They are shown again below only when tid >
        ' 0 or when there is more than one table.
        dbGrid1.Columns(colHeader.chkbox).Visible = False
        dbGrid1.Columns(colHeader.detail).Visible = False
        Dim intNum As Integer = Me.thisstyle.pageSize
        Dim rowCount As Integer = 0
        ' Chooses the data source: -1 takes the ESWorkItems list with the "workings" show fields.
        ' Any other value takes table 1 with the "working" show fields, the group filter and the
        ' optional condition filter.
        If miTid = -1 Then
            Dim rcShowFlds As String = GetShowField(Me, thisConn, "workings")
            Dim m As New ESCore11.ESWorkItems
            m.connect(thisConn.m_state)
            tmpData = m.GetList(thisConn.m_state.userId, 0, Nothing, intNum, ViewState("CurrentPageIndex") + 1, rcShowFlds, msOrdByFld, miOrdBy, thisConn.replacerId, rowCount, "", "", 0)
            If m.errNumber <> 0 Then
                errWindow.errDebug(Me, m.errNumber - -2147221504, m.errDescription, True)
                PubWeb.ReleaseComObject(m)
                GoTo gotoerr
            End If
            PubWeb.ReleaseComObject(m)
        Else
            Dim sFilterFld As String = ""
            ' Session("DataCond") is turned into a filter only for requests that came with
            ' ifHasCond "1".
            If Me.ViewState("ifHasCond") = "1" Then
                sFilterFld = m_oTabs.ReplaceFilterFlds(Session("DataCond"), False)
                If m_oTabs.errNumber <> 0 Then
                    errWindow.errDebug(Me, m_oTabs.errNumber - -2147221504, m_oTabs.errDescription, True)
                    GoTo gotoerr
                End If
            End If
            Dim tab As ESCore11.ESxlTable
            Dim rcShowFlds As String = GetShowField(Me, thisConn, "working")
            Dim sGrpFilter As String = Session("grpFilter")
            If sGrpFilter Is Nothing Then sGrpFilter = ""
            tab = m_oTabs.Item(1)
            tmpData = tab.GetData(thisConn.m_state.userId, sGrpFilter, "", miTid, intNum, ViewState("CurrentPageIndex") + 1, sFilterFld, rcShowFlds, 0, 0, "", sHiddenCols, msOrdByFld, miOrdBy, rowCount, "")

            If tab.errNumber <> 0 Then
                errWindow.errDebug(Me, tab.errNumber - -2147221504, tab.errDescription, True)
                GoTo gotoerr
            End If

            '没有任何记录时刷新一次grid
            If tmpData.EOF = True OrElse tmpData.BOF = True Then
                PubWeb.ReleaseComObject(tmpData)
                GoTo gotoerr
            End If
            If m_oTabs.Count > 1 Then
                dbGrid1.Columns(colHeader.detail).Visible = True
            End If
        End If
        If tmpData.EOF Then GoTo gotoerr
        ' When the data call leaves rowCount at 0, the recordset's TotalCount sets the pager size
        ' instead.
        If rowCount = 0 Then
            rowCount = tmpData.TotalCount
        End If
        showGrid(dbGrid1, tmpData, sHiddenCols, rowCount)
        If miTid > 0 Then
            dbGrid1.Columns(colHeader.chkbox).Visible = True
        Else
            dbGrid1.Columns(colHeader.chkbox).Visible = False
        End If
        adjustMenu()

        ' Clears the detail grids that Page_Load recreated for this postback, so they are not
        ' added a second time below.
        If panelMain.Controls.Count > 0 Then
            panelMain.Controls.Clear()
        End If
        If m_oTabs.Count <= 1 Then GoTo gotoend
        '详表
        If miTid <> 0 And m_oTabs.Count > 1 Then
            For iCount = 2 To m_oTabs.Count
                newDetailTable(m_oTabs.Item(iCount), dbGrid1.SelectedItem.Cells(thisColIndex.rcId + miFixCol).Text, dbGrid1.SelectedItem.Cells(thisColIndex.wiId + miFixCol).Text, 0, dbGrid1.SelectedItem.Cells(thisColIndex.state1 + miFixCol).Text)
            Next
        End If
' Shared exit for both the success path and the error path.
gotoend:
        PubWeb.ReleaseComObject(tmpData)
        Exit Sub
' Error path: zero records, one page, current index 0, with the pager and panel refreshed to
' match.
gotoerr:
        dbGrid1.Visible = False
        lblRecordNum.Text = 0
        ViewState("PageCount") = 1
        ViewState("CurrentPageIndex") = 0
        ShowButton()
        If panelMain.Controls.Count > 0 Then
            panelMain.Controls.Clear()
        End If
        GoTo gotoend
    End Sub

    'sHiddenCols:隐藏列;
    Private Sub showGrid(ByVal g As DataGrid, ByRef rs As ESCommon.IRecordset, ByVal hiddenCols As String, ByVal rowCount As Integer)
        Dim i, iCol As Integer
        Dim fld As String

        Dim iPageSize As Integer
        Dim t As DataTable

        If rs.EOF Then
            Exit Sub
        End If
        Dim sHiddenCols As String = ""

        Try
            ' Saving the column map right away lets the postback handlers find the wiId, rcId and
            ' state cells on the next request.
            sHiddenCols = GetHiddenCols(rs, thisColIndex, hiddenCols, True, rowCount)

            Me.ViewState("thisColIndex") = Me.thisColIndex

            t = New DataTable
            For iCol = 0 To rs.FieldCount - 1
                fld = rs.FieldName(iCol)
                t.Columns.Add(fld)
                t.Columns.Item(t.Columns.Count - 1).AllowDBNull = True
                ' A field type of 4 becomes a DateTime column. Every other column keeps the
                ' DataTable default of String.
                If rs.FieldType(iCol) = 4 Then
                    '时间字段
                    t.Columns.Item(t.Columns.Count - 1).DataType = System.Type.GetType("System.DateTime")
                End If
            Next

            ' When the recordset has a wiId field, the proc hyperlink column builds its URL from
            ' the "_wiId" field.
            If thisColIndex.wiId > 0 Then
                TryCast(g.Columns(3), HyperLinkColumn).DataNavigateUrlField = "_wiId"
            End If
            iPageSize = thisstyle.pageSize
            lblRecordNum.Text = rowCount
            ' Page count is at least 1. For example, 45 records with a page size of 20 give
            ' Ceiling(2.25) = 3, and 0 records give 1. If the stored index points past the last
            ' page, it is pulled back. An index of 5 with 3 pages becomes 2.
            ViewState("PageCount") = Math.Max(1, Math.Ceiling(lblRecordNum.Text / iPageSize))
            If ViewState("CurrentPageIndex") + 1 > ViewState("PageCount") Then
                ViewState("CurrentPageIndex") = ViewState("PageCount") - 1
            End If
            Dim dr As DataRow
            i = 0
            ' Every row of the fetched page is copied in order, with one DataRow per recordset
            ' row.
            Do While Not (rs.EOF Or rs.BOF)
                dr = t.NewRow()
                Dim value As Object
                For iCol = 0 To rs.FieldCount - 1
                    value = rs.Fields(iCol)
                    dr(iCol) = value
                Next
                t.Rows.Add(dr)
                rs.moveNext()
                i = i + 1
            Loop
            '设置按钮文本
            With g
                TryCast(.Columns(colHeader.detail), ButtonColumn).Text = Resources.res.S00086
                TryCast(.Columns(colHeader.dowi), ButtonColumn).Text = Resources.res.S00046
                TryCast(.Columns(colHeader.proc), HyperLinkColumn).Text = Resources.res.S00274
                TryCast(.Columns(colHeader.undo), ButtonColumn).Text = Resources.res.S00090
            End With
            '设置grid的风格
            DataStyleSet(g, thisstyle)

            ''''''设置grid的填充数据
            g.DataSource = t
            g.PageSize = iPageSize
            AddHandler g.ItemDataBound, AddressOf grid_itemDataBound
            ' The width counter must be reset before DataBind, because grid_itemDataBound raises
            ' it row by row and SetGridWrapOrNo reads the final maximum.
            InitMaxCharCount(m_hMaxCharCount, g.ID)
            m_sHiddenCols = sHiddenCols
            g.DataBind()
            SetGridWrapOrNo(g, thisstyle, m_hMaxCharCount.Item(g.ID.ToLower))

            If g.AllowSorting Then setGridHeaderText(g, ViewState("sortdbGrid1"))
            g.Attributes.Add("style", "border:1px;margin-top: 20px;margin-left: 20px;margin-bottom: 10px;border-top:1px #666 solid;border-right:1px #666 solid;border-left:1px #666 solid")
        Catch ex As XmlException
            errWindow.errDebug(Me, ex.LineNumber, ex.Message, True)
            lblRecordNum.Text = 0
            ViewState("PageCount") = 1
            ViewState("CurrentPageIndex") = 0
            ShowButton()
            Exit Sub
        Catch ex As Exception
            errWindow.errDebug(Me, -491, ex.Message, True)
            lblRecordNum.Text = 0
            ViewState("PageCount") = 1
            ViewState("CurrentPageIndex") = 0
            Exit Sub
        End Try
        ' With turnflag "1", even-numbered items use turnColor1 and odd-numbered items use
        ' turnColor2. grid_itemDataBound then adds no hover scripts.
        If thisstyle.turnflag = "1" Then
            For iCol = 0 To g.Items.Count - 1
                If iCol Mod 2 = 0 Then
                    g.Items(iCol).BackColor = System.Drawing.Color.FromName(thisstyle.turnColor1)
                Else
                    g.Items(iCol).BackColor = System.Drawing.Color.FromName(thisstyle.turnColor2)
                End If
            Next
        End If
        ShowButton()
        ' Selects row 0 by default. A selection index past the end, for example after a page
        ' holding fewer rows, also falls back to 0.
        If g.SelectedIndex = -1 And g.Items.Count > 0 Then g.SelectedIndex = 0
        If g.SelectedIndex > g.Items.Count - 1 Then
            g.SelectedIndex = 0
        End If
        miFixCol = g.Columns.Count
        maskWi_wait()
        setGridHiddenCols(g, sHiddenCols, 0, False)
    End Sub

    ''' <summary>
    ''' Keeps the undo link only in rows where state1 is 1 or isFirst is "2", with isFirst "2"
    ''' taking precedence for the caption and confirm text. The column is shown only if at least one
    ''' row qualifies. Header, footer and pager rows in the grid's inner table are skipped.
    ''' </summary>
    Public Sub adjustMenu()
        If dbGrid1.Items.Count = 0 Then Exit Sub
        Dim statu As String = ""
        Dim foundProc As Boolean = False
        For Each row As TableRow In dbGrid1.Controls(0).Controls

            If (TryCast(row, DataGridItem).ItemType = ListItemType.Item) OrElse (TryCast(row, DataGridItem).ItemType = ListItemType.AlternatingItem) OrElse (TryCast(row, DataGridItem).ItemType = ListItemType.SelectedItem) Then
            Else
                Continue For
            End If
            Dim found As Boolean = False

            If row.Cells(thisColIndex.state1 + miFixCol).Text = 1 Or row.Cells(thisColIndex.isFirst + miFixCol).Text = "2" Then
                found = True
            End If
            ' Clearing the cell's controls removes the link, so such a row cannot raise an undo
            ' command.
            If found = False Then  '非发起时间点且非当前时间点，不允许撤回
                row.Cells(colHeader.undo).Controls.Clear()
            Else
                If row.Cells(thisColIndex.isFirst + miFixCol).Text = "2" Then
                    statu = Resources.res.S00087
                    With TryCast(row.Cells(colHeader.undo).Controls(0), LinkButton)
                        '设置删除事件发生时候提示信息
                        .Attributes.Add("onclick", "javascript:return confirm(""" & Resources.res.S01039 & """)")
                    End With
                ElseIf row.Cells(thisColIndex.state1 + miFixCol).Text = 1 Then
                    statu = Resources.res.S01038
                    With TryCast(row.Cells(colHeader.undo).Controls(0), LinkButton)
                        '设置删除事件发生时候提示信息
                        .Attributes.Add("onclick", "javascript:return confirm(""" & Resources.res.S01040 & """)")
                    End With
                End If
                ' dbGrid_ItemCommand chooses its undo action from this caption, so the caption and
                ' the resource strings must stay identical.
                TryCast(row.Cells(colHeader.undo).Controls(0), LinkButton).Text = statu
                foundProc = True
            End If
        Next
        dbGrid1.Columns(colHeader.undo).Visible = foundProc
    End Sub

    '填充"待办"列
    Private Sub maskWi_wait()
        Dim str As String
        Dim it As DataGridItem
        For Each it In dbGrid1.Items()
            If it.ItemType() = ListItemType.Item Or it.ItemType() = ListItemType.AlternatingItem Or it.ItemType() = ListItemType.SelectedItem Then
                str = it.Cells(2).Text()

                If it.Cells(thisColIndex.state1 + miFixCol).Text() = "2" Then   'state1='已退回，正被咨询'

                    Dim lb As New Label
                    With lb
                        .Text() = str
                    End With
                    it.Cells(2).Controls.Add(lb)

                    Dim myHtmlImage As New HtmlImage
                    With myHtmlImage
                        .Height = 16
                        .Width = 16
                        .Src = "../images/redo_red.bmp"
                    End With
                    it.Cells(2).Controls.Add(myHtmlImage)

                Else
                    ' Rows without a parseable deadline get no icon.
                    If IsDate(it.Cells(thisColIndex.dlDate + miFixCol).Text()) Then
                        If CDate(it.Cells(thisColIndex.dlDate + miFixCol).Text()) < Now Then
                            If CDate(it.Cells(thisColIndex.dlDate + miFixCol).Text()).ToOADate > 0 Then
                                '超过最后期限

                                Dim lb1 As New Label
                                With lb1
                                    .Text() = str
                                End With
                                it.Cells(2).Controls.Add(lb1)

                                Dim myHtmlImage1 As New HtmlImage
                                With myHtmlImage1
                                    .Height = 16
                                    .Width = 16
                                    .Src = "../images/DELAY.bmp"
                                End With
                                it.Cells(2).Controls.Add(myHtmlImage1)
                            End If
                        End If
                    Else
                        '不显示.
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds a heading label and a DataGrid in panelMain for one detail table, holding every row
    ''' linked to rcId and wiId (page size 0, page 1). The sort string in ViewState is passed to
    ''' GetData and also applied to a DataView. An error hides the main grid and empties the panel.
    ''' With no rows, the heading is removed and no grid is added.
    ''' </summary>
    Public Sub newDetailTable(ByVal Tab As ESCore11.ESxlTable, ByVal rcId As String, ByVal wiId As String, ByVal state As ESCore11.CESEnum_wiState, ByVal state1 As ESCore11.CESEnum_wiState1)
        Dim detailTable As New System.Data.DataTable
        Dim dataView As System.Data.DataView
        Dim i As Integer
        Dim dgTmpDetail As DataGrid
        'detailHead
        Dim lbl1 As New Label
        With lbl1
            .ID = "lbl" & Tab.Id

            .Text() = "[ " & IIf(Tab.Alias <> "", Tab.Alias, Tab.Name) & " ]"
            .Font.Bold = True
            .Attributes.Add("align", "left")
            .ForeColor = System.Drawing.Color.FromName("#FF9900")
            .Style.Add("margin-left", "40px")
        End With
        panelMain.Controls.Add(lbl1)

        dgTmpDetail = New DataGrid

        ' Makes sure a sort string exists under this key, because dataGridSort reads it with
        ' string methods when the grid's header is clicked.
        If Me.ViewState("sortdbGrid" & Tab.Id) Is Nothing Then
            ViewState("sortdbGrid" & Tab.Id) = ""
        End If
        Dim sOrderBy As String = ViewState("sortdbGrid" & Tab.Id)

        ' This overwrites msOrdByFld and miOrdBy with this table's order, replacing the main
        ' grid's values.
        getOrderInfo(sOrderBy, msOrdByFld, miOrdBy)

        Dim sHiddenCols As String = ""
        Dim rs As ESCommon.IRecordset = Tab.GetData(thisConn.m_state.userId, Nothing, rcId, miTid, 0, 1, "", "", state, state1, wiId, sHiddenCols, msOrdByFld, miOrdBy, 0, "")
        If Tab.errNumber <> 0 Then
            errWindow.errDebug(Me, Tab.errNumber - -2147221504, Tab.errDescription, True)
            dbGrid1.Visible = False
            If panelMain.Controls.Count > 0 Then
                panelMain.Controls.Clear()
            End If
            Exit Sub
        End If
        If rs.EOF OrElse rs.BOF Then
            panelMain.Controls.Remove(lbl1)
            PubWeb.ReleaseComObject(rs)
            Exit Sub
        End If
        Dim detailRow As System.Data.DataRow
        For i = 0 To rs.FieldCount - 1
            detailTable.Columns.Add(rs.FieldName(i))
            detailTable.Columns.Item(detailTable.Columns.Count - 1).AllowDBNull = True
            ' A field type of 3 becomes a Double column so the DataView sorts it numerically. For
            ' example, 9 then comes before 10, where as text "10" would come first. Values are
            ' copied as strings and converted by the column type.
            If rs.FieldType(i) = 4 Then
                detailTable.Columns.Item(detailTable.Columns.Count - 1).DataType = System.Type.GetType("System.DateTime")
            ElseIf rs.FieldType(i) = 3 Then
                detailTable.Columns.Item(detailTable.Columns.Count - 1).DataType = System.Type.GetType("System.Double")
            End If
        Next
        While (rs.EOF Or rs.BOF) = False
            detailRow = detailTable.NewRow
            For i = 0 To rs.FieldCount - 1
                If IsDBNull(rs.Fields(i)) Then
                    detailRow(i) = DBNull.Value
                Else
                    detailRow(i) = rs.Fields(i).ToString
                End If
            Next
            detailTable.Rows.Add(detailRow)
            rs.moveNext()
        End While

        dataView = New DataView(detailTable)
        ' The sort string has the form "field asc" or "field desc", which DataView.Sort accepts.
        ' An empty string leaves the rows unsorted.
        dataView.Sort = ViewState("sortdbGrid" & Tab.Id)

        If dataView.Count = 0 Then
            PubWeb.ReleaseComObject(rs)
            Exit Sub
        End If

        '设置grid的填充数据
        Try
            With dgTmpDetail
                .ID = "dbGrid" & Tab.Id
                .AllowPaging = False
                .AllowSorting = True
                .AutoGenerateColumns = True
                ' Because view state is off, these grids hold no state between requests. Page_Load
                ' rebuilds them on every postback so their SortCommand can reach dataGridSort.
                .EnableViewState = False
                .CellPadding = 3
                .CellSpacing = 0
                .BorderWidth = Unit.Pixel(1)
                DataStyleSet(dgTmpDetail, thisstyle)
                .DataSource = dataView
                AddHandler .ItemDataBound, AddressOf grid_itemDataBound
                InitMaxCharCount(m_hMaxCharCount, .ID)
                m_sHiddenCols = sHiddenCols
                .DataBind()
                If .AllowSorting Then
                    setGridHeaderText(dgTmpDetail, ViewState("sortdbGrid" & Tab.Id))
                End If
                AddHandler .SortCommand, AddressOf Me.dataGridSort
                .Attributes.Add("style", "margin-top: 5px;margin-bottom: 10px;margin-left:20px;border:1px;border-top:1px #666 solid;border-right:1px #666 solid;border-left:1px #666 solid;")
                SetGridWrapOrNo(dgTmpDetail, thisstyle, m_hMaxCharCount.Item(.ID.ToLower))
            End With
        Catch ex As Exception
            errWindow.errDebug(Me, -3001, ex.Message, True)
        End Try
        '加到表单中
        panelMain.Controls.Add(dgTmpDetail)
        Dim sDtlHidCols As String = ""
        sDtlHidCols = GetHiddenCols(rs, thisColIndex, sHiddenCols, False, 0)
        If sDtlHidCols.Length > 0 Then
            setGridHiddenCols(dgTmpDetail, sDtlHidCols, 0, False)
        End If
        PubWeb.ReleaseComObject(rs)
    End Sub

    ''' <summary>
    ''' Reads wiId, isFirst and rcId from the clicked row using the column map restored from
    ''' ViewState. Rows without a wiId are ignored. "dowi" moves to the processing page, and "undo"
    ''' runs the action named by the link's caption, then rebinds and shows a VBScript MsgBox.
    ''' </summary>
    Private Sub dbGrid_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dbGrid1.ItemCommand
        '恢复列信息  
        If Not ViewState("thisColIndex") Is Nothing Then
            Me.thisColIndex = ViewState("thisColIndex")
        End If
        Dim it As DataGridItem = e.Item()
        Dim x As XmlElement = Session("goOp")
        Dim wiId As String
        Dim isFirst As Boolean
        Dim rcId As String
        Dim m As ESCore11.ESM
        wiId = e.Item.Cells(thisColIndex.wiId + miFixCol).Text
        isFirst = e.Item.Cells(thisColIndex.isFirst + miFixCol).Text = "2"
        rcId = e.Item.Cells(thisColIndex.rcId + miFixCol).Text
        If wiId = "" Then Exit Sub
        m = New ESCore11.ESM
        m.connect(thisConn.m_state, thisConn.conn, 1)
        Select Case e.CommandName
            Case "dowi"
                Dim url As String = "../Appfunc/main.aspx?repref=" & Session("repref") & "&rcId=" & rcId & "&wiId=" & wiId & "&aepUrl=" & aepUrl & "&tid1=" & miTid & "&isReadOnly=" & 0
                Session("dowi") = True
                PubWeb.ReleaseComObject(m)
                ' Response.Redirect ends the request by default, so the COM object is released
                ' before the call, since the release at the end of this method would not be
                ' reached.
                Response.Redirect(url)
            Case "undo"
                '当undo之后，立即刷新表单           
                Dim actIdName As String = TryCast(e.CommandSource, LinkButton).Text()
                ' This is the default success message built from the caption. The MarkOpen branch
                ' replaces it with the error description when MarkOpen fails.
                Dim sDlgmessage As String = "MsgBox space(5) & """ & publicCls.rmFunc(Resources.res.S01041, actIdName) & """ & space(15), vbInformation+vbOKOnly,""" & Resources.res.S00147 & """" & vbCr
                ''0     ---1---    2
                ''上次 ---"发起" --- 本次
                ''0        ---1---   ---2---
                ''未处理！---已完成---       
                ''0     ---1---     2
                ''上次 ---已撤回--- 本次
                Select Case actIdName
                    ' Cases compare against the same resource strings that adjustMenu wrote into
                    ' the link text.
                    Case Resources.res.S00087   '把本待办撤回
                        ''''回到undo之前的状态'''
                        Dim bContinueFor As Boolean = False
                        Dim bRes As Boolean = False
                        '由三种情况：1.操作撤回是为了继续处理，此时，grpId,repPrvId1,repId1不变
                        '2.操作撤回是为了分派委托，此时，grpId,repPrvId1,repId1均发生变化
                        bRes = m.MarkOpen(rcId, "", bContinueFor, False, -1)
                        ' RepearWorkItem runs only after MarkOpen succeeds. A MarkOpen failure
                        ' changes only the message and still rebinds.
                        If Not bRes Then
                            sDlgmessage = "MsgBox space(5) & """ & m.errDescription & """ & space(15), vbInformation+vbOKOnly,""" & Resources.res.S00147 & """" & vbCr
                        ElseIf Not m.RepearWorkItem(wiId, -1, "") Then
                            errWindow.errDebug(Me, m.errNumber - -2147221504, publicCls.rmFunc(Resources.res.S01041, actIdName), True)
                            PubWeb.ReleaseComObject(m)
                            Exit Sub
                        End If
                    Case Resources.res.S01038 '把本状态置为未处理
                        If Not m.ReleaseWorkItem(wiId) Then
                            errWindow.errDebug(Me, m.errNumber - -2147221504, publicCls.rmFunc(Resources.res.S01041, actIdName), True)
                            PubWeb.ReleaseComObject(m)
                            Exit Sub
                        End If
                End Select
                ' Rebinds before registering the message so the row shows its new state.
                setDbGrid()
                errWindow.innerScript(Me, sDlgmessage, "vbscript", "showMsgClientScript", True, 0)
        End Select
        PubWeb.ReleaseComObject(m)
    End Sub

    ''' <summary>
    ''' Shared by the main grid and all detail grids. It sets font size and colour on every cell and
    ''' its first link. Header rows get the th styles and, if set, nowrap. Data cells get date
    ''' cleanup and length truncation, and the widest row width is tracked. Hover colour scripts are
    ''' added unless alternating colours are on.
    ''' </summary>
    Private Sub grid_itemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        Dim str As String

        Dim k As Long = e.Item.Cells.Count
        Dim j As Long
        For j = 0 To k - 1
            With e.Item.Cells(j)
                .Style.Add("font-size", thisstyle.HbgFontSize.ToString)
                .Style.Add("color", thisstyle.HbgFontColor)
                If .Controls.Count > 0 Then
                    If String.Compare(.Controls(0).GetType().Name, "linkbutton", True) = 0 OrElse _
                        String.Compare(.Controls(0).GetType().Name, "datagridlinkbutton", True) = 0 Then
                        TryCast(.Controls(0), LinkButton).Style.Add("font-size", thisstyle.HbgFontSize.ToString)
                        TryCast(.Controls(0), LinkButton).Style.Add("color", thisstyle.HbgFontColor)
                    ElseIf String.Compare(.Controls(0).GetType().Name, "HyperLink", True) = 0 Then
                        TryCast(.Controls(0), HyperLink).Style.Add("font-size", thisstyle.HbgFontSize.ToString)
                        TryCast(.Controls(0), HyperLink).Style.Add("color", thisstyle.HbgFontColor)
                    End If
                End If
            End With
        Next

        ' A header row has no DataItem, so it takes the thbg settings over the HbgFont ones
        ' applied above.
        If e.Item.DataItem Is Nothing Then
            k = e.Item.Cells.Count
            For j = 0 To k - 1
                With e.Item.Cells(j)
                    .Style.Add("font-size", thisstyle.thbgFontSize.ToString)
                    .Style.Add("color", thisstyle.thbgFontColor)
                    If .Controls.Count > 0 Then
                        If String.Compare(.Controls(0).GetType().Name, "linkbutton", True) = 0 OrElse _
                            String.Compare(.Controls(0).GetType().Name, "datagridlinkbutton", True) = 0 Then
                            TryCast(.Controls(0), LinkButton).Style.Add("font-size", thisstyle.thbgFontSize.ToString)
                            TryCast(.Controls(0), LinkButton).Style.Add("color", thisstyle.thbgFontColor)
                        ElseIf String.Compare(.Controls(0).GetType().Name, "HyperLink", True) = 0 Then
                            TryCast(.Controls(0), HyperLink).Style.Add("font-size", thisstyle.thbgFontSize.ToString)
                            TryCast(.Controls(0), HyperLink).Style.Add("color", thisstyle.thbgFontColor)
                        End If
                    End If
                End With
            Next
            If Not mbStyleWrap Then
                k = e.Item.Cells.Count
                For j = 0 To k - 1
                    With e.Item.Cells(j)
                        .Attributes.Remove("nowrap")
                        .Attributes.Add("nowrap", "nowrap")
                    End With
                Next
            End If
        Else
            Dim m As Integer
            ' Data cells start after the declared columns. Detail grids declare none, so for them
            ' this is 0.
            Dim iFix As Integer = TryCast(sender, DataGrid).Columns.Count
            k = e.Item.Cells.Count
            For j = iFix To k - 1
                If e.Item.Cells(j).Visible Then
                    str = e.Item.Cells(j).Text.Trim()
                    If str <> "" Then
                        ' Only cells whose underlying DataTable value is a DateTime are treated as
                        ' dates, so text that merely looks like a date is left alone.
                        If IsDate(str) AndAlso (e.Item.DataItem(CInt(j - iFix)).GetType.ToString.ToLower = "system.datetime") Then
                            With e.Item.Cells(j)
                                Dim d As Date = CDate(str)
                                ' Dates at or below OLE Automation value 0 are blanked. Dates at
                                ' exactly midnight lose their time part and show as short dates.
                                If d.ToOADate <= 0 Then
                                    .Text = ""
                                Else
                                    If Hour(CDate(str)) = 0 AndAlso Minute(CDate(str)) = 0 AndAlso Second(CDate(str)) = 0 Then
                                        .Text = CDate(str).ToShortDateString
                                    End If
                                End If
                            End With
                        Else
                            ' For example, with mIMaxLen 50, a 60-character text becomes its first
                            ' 50 characters followed by " ...".
                            If (Len(str) > mIMaxLen) And (mIMaxLen > 0) Then
                                With e.Item.Cells(j)
                                    .Text = Left(str, mIMaxLen) & " ..."
                                End With
                            End If
                        End If
                    End If
                End If
            Next j
            If thisstyle.setHWeight <> "1" Then
                m = 0
                For j = 0 To k - 1
                    ' Width is the sum of Encoding.Default byte counts of the row's cells. Cells
                    ' whose data-column index, j - iFix, is in the hidden list are skipped. The
                    ' fixed columns give negative indexes.
                    If m_sHiddenCols.Length = 0 OrElse Not inc.pubfunc.f_itemExists(j - iFix, m_sHiddenCols, ",") Then
                        m = m + System.Text.Encoding.Default.GetByteCount(e.Item.Cells(j).Text)
                    End If
                Next
                If m > m_hMaxCharCount((TryCast(sender, DataGrid).ID.ToLower)) Then
                    m_hMaxCharCount((TryCast(sender, DataGrid).ID.ToLower)) = m
                End If
            End If
            If thisstyle.turnflag = "1" Then

            Else
                If e.Item.ItemType() = ListItemType.Item Or e.Item.ItemType() = ListItemType.AlternatingItem Or e.Item.ItemType() = ListItemType.SelectedItem Then
                    ' When the selected colour differs from the hover colour, the scripts leave
                    ' alone any row already painted in the selected colour. Otherwise, mouseout
                    ' restores HbgColor on every row except the one at dbGrid1's selected index.
                    If thisstyle.thselBgColor.Trim.ToLower <> thisstyle.thoverColor.Trim.ToLower Then
                        e.Item.Attributes.Add("onmouseover", "if('" & thisstyle.thselBgColor.Trim.ToLower & "'!=this.style.backgroundColor){this.style.backgroundColor='" & thisstyle.thoverColor & "'}")
                        e.Item.Attributes.Add("onmouseout", "if('" & thisstyle.thselBgColor.Trim.ToLower & "'!=this.style.backgroundColor){this.style.backgroundColor='" & thisstyle.thoutColor & "'}")
                    Else
                        e.Item.Attributes.Add("onmouseover", "this.style.backgroundColor='" & thisstyle.thoverColor & "'")
                        Dim curSelIdx As Integer = dbGrid1.SelectedIndex
                        If curSelIdx < 0 Then curSelIdx = 0
                        If curSelIdx <> e.Item.ItemIndex Then
                            e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor='" & thisstyle.HbgColor & "'")
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebinding makes the detail grids follow the newly selected row.
    ''' </summary>
    Private Sub dbGrid1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dbGrid1.SelectedIndexChanged
        setDbGrid()
    End Sub

    Private Sub btnGotoCond_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGotoCond.Click
        Response.Redirect("../Appfunc/dataCond.aspx?aepUrl=" + aepUrl)
    End Sub

    Protected Sub btnBatchDowi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBatchDowi.Click
        Dim m As ESCore11.ESM = New ESCore11.ESMClass
        m.connect(thisConn.m_state, Nothing, 1)
        Dim bRes As Boolean
        Dim grpIds As String
        Dim swIIds As String
        Dim rcId, wiId As String
        Dim url As String
        Dim cb As HtmlInputCheckBox
        lNum = 0
        lNoNum = 0
        lDealNum = 0
        For i As Long = 0 To CType(dbGrid1.Items.Count - 1, Long)
            Try
                ' Checkboxes sit in cell 0. If one cannot be read, the method stops without any
                ' message.
                cb = TryCast(dbGrid1.Items(i).Cells(0).Controls(0), HtmlInputCheckBox)
                If cb.Checked = False Then Continue For
            Catch ex As Exception
                Exit Sub
            End Try
            lNum += 1
            wiId = dbGrid1.Items(i).Cells(thisColIndex.wiId + miFixCol).Text
            rcId = dbGrid1.Items(i).Cells(thisColIndex.rcId + miFixCol).Text
            f_appItemToList(wiId, swIIds, ",")
            f_appItemToList(rcId, grpIds, ",")
        Next

        ' With nothing ticked, S01006 is shown and CheckOut is not called.
        bRes = (lNum = 0)
        If bRes Then
            errWindow.errDebug(Me, "", mRm.GetString("S01006"), True)
            PubWeb.ReleaseComObject(m)
            Exit Sub
        End If
        If Not m.CheckOut(grpIds, swIIds, Nothing) Then
            errWindow.errDebug(Me, m.errNumber - -2147221504, m.errDescription, True)
            PubWeb.ReleaseComObject(m)
            Exit Sub
        ElseIf swIIds = "" Then
            errWindow.errDebug(Me, "", mRm.GetString("S01007"), True)
            PubWeb.ReleaseComObject(m)
            Exit Sub
        End If
        ' The number of items equals the upper bound of the split array plus one, so "a,b,c" gives
        ' 3.
        lDealNum = UBound(Split(swIIds, ",", -1, CompareMethod.Binary)) + 1
        lNoNum = lNum - lDealNum
        url = "todoBatch.aspx?tid=" + Session("tid1").ToString() + "&rtid=" + Session("repref").ToString + "&swiIds=" + swIIds + "&srcIds=" + grpIds
        ' JavaScriptStringEncode keeps the ids and URL from breaking out of the quoted script
        ' argument.
        errWindow.innerScript(Me, "BatchDowiClick('" + HttpUtility.JavaScriptStringEncode(url) + "')", "JavaScript", "showMsgClientScript", True, 1)
        PubWeb.ReleaseComObject(m)
    End Sub
    ''' <summary>
    ''' Control events run between Load and LoadComplete, so this final rebind reflects any page,
    ''' sort or selection change made by them. It also replaces the detail grids Page_Load
    ''' recreated.
    ''' </summary>
    Private Sub Page_LoadComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LoadComplete
        If IsPostBack Then setDbGrid()
    End Sub
End Class
