Option Strict Off
Option Explicit On

Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports ESCommon
Partial Public Class Appfunc_log
    Inherits ESBasePage

    ''' <summary>
    ''' Column positions inside the log recordset, used as the second index of rs.RowFields; the
    ''' numbers are not in declaration order, so each member must match the recordset's own column
    ''' layout.
    ''' </summary>
    Enum colIndex As Integer
        desprition = 5
        logtime = 0
        repName = 6
        opr = 1
    End Enum

    ''' <summary>
    ''' Filled by getOrderInfo in setDbGrid1 from the sort string held in txtSortField.
    ''' </summary>
    Private sOrdByFld As String = ""
    Private iOrdBy As Int64 = 0
    Private aepUrl As String

    ''' <summary>
    ''' Sets the pager from ViewState, which setDbGrid1 has just refreshed: at the first page, plain
    ''' labels replace the First/Previous buttons, and at the last page they replace Next/Last. For
    ''' example, index 0 of 3 pages shows "1" of "3", with only Next/Last clickable; with one page,
    ''' all four are labels.
    ''' </summary>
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
    ''' Toggles the sort direction when the same column is clicked again, and otherwise starts
    ''' ascending. For example, "logtime desc" plus a click on logtime gives "logtime asc", while a
    ''' click on repName gives "repName asc". The result is kept in Session so that later loads of
    ''' the page reuse it.
    ''' </summary>
    Sub dataGridSort(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles dbGrid1.SortCommand

        Dim order As String
        Dim fld As String

        ' The field name is taken only when the stored value carries an " asc" or " desc" suffix;
        ' the text before the last space is the column.
        If Not (txtSortField.Value.ToLower.IndexOf(" desc") = -1 And txtSortField.Value.ToLower.IndexOf(" asc") = -1) Then
            fld = txtSortField.Value.Substring(0, txtSortField.Value.LastIndexOf(" "))
            If fld = e.SortExpression Then
                If txtSortField.Value.ToLower.IndexOf(" asc") = -1 Then
                    order = " asc"
                Else
                    order = " desc"
                End If
            Else
                order = " asc"
            End If
        Else
            order = " asc"
        End If

        txtSortField.Value = e.SortExpression & order
        Session("sort") = txtSortField.Value
        setDbGrid1()
    End Sub

    ''' <summary>
    ''' Clamps the typed page to the range 1 to PageCount and turns non-numeric input into 1, then
    ''' stores it as a zero-based index. For example, 9 with 4 pages becomes page 4, index 3.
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
        setDbGrid1()
    End Sub

    ''' <summary>
    ''' Moves relative to the page number left in lblCurPage by the last ShowButton call. Only the
    ''' upper bound is corrected later, by the clamp in setDbGrid1.
    ''' </summary>
    Sub PageChange(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)
        Dim pageNum As Object
        pageNum = e.CommandArgument
        
        If pageNum = "first" Then
            lblCurPage.Text = 1
        ElseIf pageNum = "pre" Then
            lblCurPage.Text = lblCurPage.Text - 1
        ElseIf pageNum = "next" Then
            lblCurPage.Text = lblCurPage.Text + 1
        ElseIf pageNum = "last" Then
            lblCurPage.Text = ViewState("PageCount")
        End If
        ViewState("CurrentPageIndex") = lblCurPage.Text - 1
        setDbGrid1()
    End Sub

    Public msLogType As String = ""
    ''' <summary>
    ''' Stops with an error when there is no connection in Session. On the first request only, it
    ''' copies the query string filters and the computed date range into ViewState, where they
    ''' survive postbacks. On every request it rebuilds the grid.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        aepUrl = "../Appfunc/log.aspx"
        If Session("conn") Is Nothing Then
            errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
            If Not mRm Is Nothing Then Page.DataBind()
            Exit Sub
        End If
        If Session("conn") Is Nothing OrElse Session("conn").workByReplacer Then
            Response.End()
        End If

        If Not IsPostBack Then
            ViewState("CurrentPageIndex") = 0

            Dim type As Object = Request.QueryString("type")
            ViewState("type") = type
            ViewState("operator") = Request.QueryString("operator")
            ' With no operator in the query string, the log of the current user is shown.
            If ViewState("operator") = "" Then ViewState("operator") = thisConn.m_state.userId
            ViewState("desc") = Request.QueryString("desc")
            ViewState("rtid") = Request.QueryString("rtid")
            ' The caption resource key is built from the type number; type 1 gives "S00030".
            msLogType = mRm.GetString("S0003" & (CInt(type) - 1).ToString)
            Dim startDateStr As String
            Dim endDateStr As String
            Select Case type
                Case "1"
                    startDateStr = Today.ToShortDateString
                    endDateStr = Today.ToShortDateString
                    msLogType = msLogType & " " & endDateStr.ToString
                Case "2"
                    startDateStr = Today.AddDays(-1).ToShortDateString
                    endDateStr = Today.AddDays(-1).ToShortDateString
                    msLogType = msLogType & " " & endDateStr.ToString
                Case "3"
                    ' The week runs Monday to Sunday, with Sunday counted as day 7. On a Wednesday
                    ' (3), the start is today minus 2 and the end is today plus 4.
                    startDateStr = Today.AddDays(1 - IIf(Today.DayOfWeek = DayOfWeek.Sunday, 7, Today.DayOfWeek)).ToShortDateString
                    endDateStr = Today.AddDays(7 - IIf(Today.DayOfWeek = DayOfWeek.Sunday, 7, Today.DayOfWeek)).ToShortDateString
                    msLogType = msLogType & " " & startDateStr.ToString & " " & mRm.GetString("S00122") & " " & endDateStr.ToString
                Case "4"
                    ' The first of the month is today minus (Day − 1). The last day is one month
                    ' later, minus a day. On the 15th this yields the 1st and the month's final
                    ' day.
                    startDateStr = Today.AddDays(1 - Today.Day).ToShortDateString
                    endDateStr = Today.AddDays(1 - Today.Day).AddMonths(1).AddDays(-1).ToShortDateString
                    msLogType = msLogType & " " & startDateStr.ToString & " " & mRm.GetString("S00122") & " " & endDateStr.ToString
                Case "5"
                    ' A custom range comes straight from the query string and adds nothing to the
                    ' caption.
                    startDateStr = Request.QueryString("startdate")
                    endDateStr = Request.QueryString("enddate")

            End Select
            If Not mRm Is Nothing Then Page.DataBind()

            ' Missing, invalid or pre-1900 dates fall back to 1 January 1900. This also covers a
            ' type outside 1 to 5, where both strings stay unset.
            If Not IsDate(startDateStr) Then
                ViewState("startdate") = New DateTime(1900, 1, 1)
            Else
                If CDate(startDateStr) < New DateTime(1900, 1, 1) Then
                    ViewState("startdate") = New DateTime(1900, 1, 1)
                Else
                    ViewState("startdate") = CDate(startDateStr)
                End If
            End If

            If Not IsDate(endDateStr) Then
                ViewState("enddate") = New DateTime(1900, 1, 1)
            Else
                If CDate(endDateStr) < New DateTime(1900, 1, 1) Then
                    ViewState("enddate") = New DateTime(1900, 1, 1)
                Else
                    ViewState("enddate") = CDate(endDateStr)
                End If
            End If

            ' The default order is newest first. It is shared through Session with dataGridSort.
            If Session("sort") Is Nothing Then
                Session("sort") = "logtime desc"
            End If
            txtSortField.Value = Session("sort")
        End If
        ' This runs on postbacks too, so the paging and sort handlers bind the grid a second time
        ' with their new state.
        setDbGrid1()
    End Sub

    ''' <summary>
    ''' Builds a DataTable holding only the current page of log records, fetched with the filter
    ''' stored in ViewState. It then binds that table to dbGrid1 and updates the pager.
    ''' </summary>
    Sub setDbGrid1()
        Dim thisTable As New DataTable
        Dim colm As DataColumnCollection
        colm = thisTable.Columns
        colm.Add("description")
        colm.Add("logtime", Type.GetType("System.DateTime"))
        colm.Add("repName")
        colm.Add("operator")
        colm.Add("rcId")
        colm.Add("wiId")

        Dim i As Integer, n As Integer
        Dim field As New ESSa11.CESType_FilterLog

        Dim objLog As ESSa11.ESLogRecords
        objLog = New ESSa11.ESLogRecordsClass
        objLog.conn(thisConn.m_state)

        getOrderInfo(txtSortField.Value, Me.sOrdByFld, Me.iOrdBy)

        ' The log type is fixed at 1 here, whatever the type query value was.
        field.LogType = 1
        field.startDate = ViewState("startdate")
        field.endDate = ViewState("enddate")
        field.rtId = ViewState("rtid")
        field.Desc = ViewState("desc")
        field.userId = CInt(ViewState("operator"))
        objLog.setFilter(field)
        Dim rs As ESCommon.IRecordset
        rs = objLog.GetAll

        ' The component reports errors as numbers offset by vbObjectError; subtracting it gives
        ' the plain error code shown to the user.
        If objLog.errNumber <> 0 Then
            errWindow.errDebug(Me, objLog.errNumber - vbObjectError, objLog.errDescription, True)
            dbGrid1.Visible = False
            Exit Sub
        End If

        If rs Is Nothing Then
            objLog = Nothing
            dbGrid1.Visible = False
            Exit Sub
        End If

        Dim pageSize As Integer = Application("pageSize")

        lblRecordNum.Text = rs.RowCount
        ' The page count is the ceiling of rows over page size, with a minimum of 1. For example,
        ' 45 rows at 20 per page gives 3, and 0 rows gives 1. The current index is then pulled
        ' back if it points past the last page.
        ViewState("PageCount") = Math.Max(1, Math.Ceiling(lblRecordNum.Text / pageSize))
        If ViewState("CurrentPageIndex") + 1 > ViewState("PageCount") Then
            ViewState("CurrentPageIndex") = ViewState("PageCount") - 1
        End If

        ' Copies at most pageSize rows, starting at the zero-based row n. With index 2 and size
        ' 20, the first n is 40, and the loop stops once i + 40 exceeds RowCount. The rcId and
        ' wiId columns stay empty.
        For i = 1 To pageSize
            If i + ViewState("CurrentPageIndex") * pageSize > rs.RowCount Then Exit For
            n = i + ViewState("CurrentPageIndex") * pageSize - 1
            Dim row As DataRow
            row = thisTable.NewRow
            With row
                .Item("description") = rs.RowFields(n, colIndex.desprition)
                .Item("logtime") = rs.RowFields(n, colIndex.logtime)
                .Item("repName") = rs.RowFields(n, colIndex.repName)
                .Item("operator") = rs.RowFields(n, colIndex.opr)
            End With
            thisTable.Rows.Add(row)

            ' The reads use n explicitly rather than the recordset's cursor position.
            rs.moveNext()
        Next
        rs = Nothing

        Dim ds As DataView
        ds = New DataView(thisTable)
        ' The session sort applies only to the rows of this page, because the table holds nothing
        ' else.
        ds.Sort = Session("sort")

        Try
            With dbGrid1
                .Columns(2).HeaderText = mRm.GetString("S00037")
                .Columns(3).HeaderText = mRm.GetString("S00092")
                .Columns(4).HeaderText = mRm.GetString("S00093")
                .Columns(5).HeaderText = mRm.GetString("S00094")
                .HeaderStyle.BackColor = System.Drawing.Color.FromName(Application("thBgColor"))
                .DataSource = ds
                .PageSize = pageSize
                .DataBind()
                ' The header of the current sort column is marked from the same sort string that
                ' the view uses.
                If .AllowSorting Then
                    setGridHeaderText(dbGrid1, txtSortField.Value)
                End If
                .Attributes.Add("style", "border:1px;margin-top: 20px;margin-left: 20px;margin-bottom: 10px;border-top:1px #666 solid;border-right:1px #666 solid;border-left:1px #666 solid;width:96%;")
            End With
        Catch ex As Exception
            ' Any failure while binding is reported with the code -185, and the page still
            ' continues to set the pager.
            errWindow.errDebug(Me, -185, ex.Message, True)
        End Try

        ' Called last so that the pager reads the final PageCount and the clamped page index.
        ShowButton()
        
    End Sub

End Class
