Option Strict Off
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.Net
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Text
''' <summary>
''' Shared helper routines for an ASP.NET Web Forms application: filling and selecting
''' DropDownLists, building command link banners, marking sorted DataGrid headers, and styling grids
''' from a style record kept in Session. A second group converts between collection objects, XML and
''' a small JSON dialect, rewrites numeric and date cell text inside a book XML tree, and filters
''' user HTML against an element allowlist. Other routines keep book data and grid styles in
''' Session, emit client print-setting scripts, build filter condition XML, and validate IP list
''' patterns. The rest call web services over POST, GET or SOAP, caching each SOAP target namespace
''' per URL in one shared table.
''' </summary>
Public Class publicCls
    ''' <summary>
    ''' Sort direction for CreateDropList. Asc and Desc add " asc" or " desc" to the view's sort
    ''' expression; NoSort leaves the rows in query order.
    ''' </summary>
    Public Enum SortType
        Asc = 0
        Desc = 1
        NoSort = 2
    End Enum

    ''' <summary>
    ''' A key that is missing from appSettings falls back to defaultV, or to "" when no default is
    ''' passed. A key that is present but empty still returns its empty value, because only Nothing
    ''' triggers the fallback.
    ''' </summary>
    Public Shared Function GetSettings(ByVal name As String, _
                                       Optional ByVal defaultV As Object = Nothing) As Object
        If Not System.Configuration.ConfigurationManager.AppSettings(name) Is Nothing Then
            Return System.Configuration.ConfigurationManager.AppSettings(name)
        Else
            If Not defaultV Is Nothing Then
                Return defaultV
            Else
                Return ""
            End If
        End If
    End Function
    'HideTr主要用于在客户端需要隐藏某行时候调用,设定style为display none.
    Public Shared Sub HideTr(ByRef tr As HtmlControls.HtmlTableRow)
        ' Clear removes every other inline style on the row, so the row ends up with display:none
        ' as its only inline style.
        tr.Style.Clear()
        tr.Style.Add("display", "none")
    End Sub
    ''' <summary>
    ''' Cuts the URL at the earliest special character found, using the pipe-separated
    ''' SpecialCharInURL setting or "?" and "!" by default. A match at position 0 is ignored because
    ''' only an index above 0 counts. For example, "page.aspx?a=1!b" is cut at the "?" and becomes
    ''' "page.aspx". A URL with no match comes back unchanged.
    ''' </summary>
    Public Shared Function GetURLBeforeSpecialChar(ByVal url As String) As String
        '防止字符How'的'被误判为一个特殊字符,我们只将如下字符看作是特殊字符.
        Dim arrSpecialChar() As String = GetSettings("SpecialCharInURL", "?|!").Split("|")
        Dim rtn As String = url
        Dim pos As Integer = 0
        Dim index As Integer = 0
        Dim i As Integer
        For i = 0 To arrSpecialChar.Length - 1
            index = url.IndexOf(arrSpecialChar(i))
            ' pos = 0 means nothing has been found yet, so the first hit is taken and each later
            ' hit replaces it only if it lies further left.
            If index > 0 AndAlso (index < pos OrElse pos = 0) Then
                pos = index
            End If
        Next
        If pos > 0 Then
            rtn = url.Substring(0, pos)
        End If
        Return rtn
    End Function
    ''' <summary>
    ''' Rebuilds the row as one centred cell per comma-separated entry of the form
    ''' text:command[:argument[:script[:language]]], followed by a trailing empty cell. Each
    ''' LinkButton raises hand through its Command event. Each entry needs at least text and
    ''' command, because str2(1) is read without a length check.
    ''' </summary>
    Public Shared Sub funcBanner(ByVal funcList As String, ByVal bgColor As String, ByVal fontColor As String, ByVal w As Integer, _
                                 ByRef tr As TableRow, ByVal hand As CommandEventHandler)
        tr.Controls.Clear()
        If IsDBNull(funcList) Or funcList = "" Then Exit Sub
        Dim str1() = Split(funcList, ",")
        Dim str2()
        Dim dim2 As Integer
        Dim i As Integer
        Dim l As LinkButton
        Dim jscript As String
        For i = 0 To str1.GetUpperBound(0)
            str2 = Split(str1(i), ":")
            dim2 = str2.Length
            l = New LinkButton
            With l
                ' The loop index is appended to the control ID, so two entries with the same
                ' command name still get distinct IDs.
                .ID = str2(1) & "_" & i
                .Text = str2(0)
                .ForeColor = Color.FromName(fontColor)
                .CommandName = str2(1)
            End With
            If dim2 >= 3 Then l.CommandArgument = str2(2)
            jscript = ""
            If dim2 >= 4 Then
                If str2(3).ToString.Trim <> "" Then
                    ' A non-blank script becomes "return script;" so the client handler's result
                    ' can cancel the postback. For example, "confirm()" gives "return confirm();".
                    jscript = "return " & str2(3) & ";"
                End If
                If dim2 >= 5 Then
                    If String.Compare(str2(4), "vbscript", True) = 0 And str2(3).ToString.Trim <> "" Then
                        ' When the fifth part is "vbscript" (any case), the return prefix is
                        ' dropped and only "script;" is kept.
                        jscript = str2(3) & ";"
                    End If
                End If
            End If
            If jscript.Trim = "" Then
            Else
                If dim2 >= 5 Then
                    ' When a fifth part is present, it is placed between "javascript:" and the
                    ' script. For example, "check():vbscript" produces onclick
                    ' "javascript:vbscript:check();".
                    l.Attributes.Add("onclick", "javascript:" & str2(4) & ":" & jscript)
                Else
                    l.Attributes.Add("onclick", "javascript:" + jscript)
                End If
            End If
            AddHandler l.Command, hand
            Dim c As New TableCell
            With c
                .Width = Unit.Pixel(w)
                .HorizontalAlign = HorizontalAlign.Center
                .Controls.Add(l)
            End With
            tr.Cells.Add(c)
        Next
        ' The empty cell after the buttons takes up the rest of the row, so the fixed-width button
        ' cells stay packed to the left.
        Dim cempty As New TableCell
        tr.Cells.Add(cempty)
        tr.BackColor = Color.FromName(bgColor)
    End Sub
    '改变droplist为所需要的状态,未来若需要，可以为datagrid创建相似的函数.
    'defaultVal: 1)defaultVal不传:先默认设置为[noVal],数值存储的时候defaultVal被更改为空,5,6属于此种.
    '           2)defaultVal为空:   第3,4种操作在客户端会有这样的调用,之所以不赋值"[noVal]"是因为dropNoval控件不用此种控件.
    '           3)defaultVal有值为第一列，则设置为defaultVal;无对应的defaultVal,则置为空.
    'sortColumn: 创建dropDownList时候，指定是否按照哪一列排序,
    'sortTypeValue: 采用何种方式排序
    Public Shared Sub CreateDropList(ByRef objDropDownList As DropDownList, _
                                    ByVal connString As String, _
                                    ByVal selectCommandText As String, _
                                    Optional ByVal defaultVal As String = "", _
                                    Optional ByVal sortColumn As Integer = 1, _
                                    Optional ByVal sortTypeValue As publicCls.SortType = publicCls.SortType.Asc)
        Dim rm As System.Resources.ResourceManager = CType(objDropDownList.Page.Application("RM"), System.Resources.ResourceManager)
        Try
            ' Runs the query through a SqlDataAdapter, wraps the table in a DataView, and binds
            ' column 0 as the value. The text comes from column 1 only when the result has exactly
            ' two columns; otherwise the value column doubles as the text. After binding,
            ' SetDropListValue selects defaultVal. Any failure replaces the list with a single
            ' resource-text item and reports the message, built through rmFunc, to errWindow.
            Dim theSelectCommande As Data.SqlClient.SqlDataAdapter = New Data.SqlClient.SqlDataAdapter(selectCommandText, connString)
            Dim ds As Data.DataSet = New Data.DataSet
            theSelectCommande.Fill(ds, "selectTable")
            Dim dt As Data.DataTable = New Data.DataTable
            dt = ds.Tables("selectTable")
            ' An empty result gets a placeholder row with value "" and resource text. Writing
            ' Item(1) requires the query to return at least two columns.
            If dt.Rows.Count = 0 Then
                Dim r As Data.DataRow = dt.NewRow
                With r
                    .Item(0) = ""
                    .Item(1) = Global.ESWeb10.Resources.res.S00061
                End With
                dt.Rows.Add(r)
            End If
            Dim dv As New Data.DataView(dt)
            Dim sortCash As String
            If sortTypeValue <> publicCls.SortType.NoSort Then
                ' sortColumn, which defaults to 1, is used only when the table has more than one
                ' column. A single-column table always sorts on column 0.
                If dt.Columns.Count > 1 Then
                    sortCash = dt.Columns.Item(sortColumn).Caption
                Else
                    sortCash = dt.Columns.Item(0).Caption
                End If
                If sortTypeValue = publicCls.SortType.Desc Then
                    sortCash = sortCash & " desc"
                ElseIf sortTypeValue = publicCls.SortType.Asc Then
                    sortCash = sortCash & " asc"
                End If
                dv.Sort = sortCash
            End If
            With objDropDownList
                .DataSource = dv
                .DataValueField = dt.Columns.Item(0).Caption
                .DataTextField = .DataValueField
                If dt.Columns.Count = 2 Then
                    .DataTextField = dt.Columns.Item(1).Caption
                End If
                .DataBind()
            End With
            ' A Nothing default becomes "", which is not the "[noVal]" marker, so SetDropListValue
            ' tries to find an item whose value is an empty string.
            If defaultVal Is Nothing Then
                defaultVal = ""
            End If
            SetDropListValue(objDropDownList, defaultVal)
        Catch ex As Exception
            objDropDownList.Items.Clear()
            Dim li As New ListItem
            With li
                .Value = ""
                .Text = Global.ESWeb10.Resources.res.S00062
            End With
            objDropDownList.Items.Add(li)
            errWindow.errDebug(objDropDownList.Page, _
                               errWindow.ErrorType.DropListDataBind, _
                               rmFunc(Global.ESWeb10.Resources.res.S00063, objDropDownList.ID.ToString, ex.Message, selectCommandText))
        End Try
    End Sub
    '改变droplist为所需要的状态,未来若需要，可以为datagrid创建相似的函数.
    'sVal=[noVal]: 默认认为[noVal]是不存在的.
    'sText=[noText]: 默认认为[noText]是不存在的
    Public Shared Function SetDropListValue(ByRef objDropDownList As DropDownList, _
                                        Optional ByVal sVal As String = "[noVal]", _
                                        Optional ByVal sText As String = "[noText]") As Integer
        Dim rm As System.Resources.ResourceManager = CType(objDropDownList.Page.Application("RM"), System.Resources.ResourceManager)
        Dim li As ListItem
        Try
            ' Returns 1 when an item was selected and -1 otherwise, including after an error. The
            ' value is tried first. The text is tried only when sVal is the "[noVal]" marker, so a
            ' real value that has no match never falls back to the text. The value is trimmed
            ' before lookup; the text is compared to "[noText]" untrimmed but trimmed for the
            ' search.
            If sVal Is Nothing Then
                sVal = "[noVal]"
            End If
            If sText Is Nothing Then
                sText = "[noText]"
            End If
            If String.Compare(sVal.Trim, "[noVal]") <> 0 Then
                li = objDropDownList.Items.FindByValue(sVal.Trim)
                If Not li Is Nothing Then
                    'it is possible that the sVal has no match, then the li has the first item selected.
                    objDropDownList.SelectedIndex = -1
                    li.Selected = True
                    Return 1
                End If
            Else
                If String.Compare(sText, "[noText]") <> 0 Then
                    li = objDropDownList.Items.FindByText(sText.Trim)
                    If Not li Is Nothing Then
                        'it is possible that the sText has no match,then the li has the first item selected.
                        objDropDownList.SelectedIndex = -1
                        li.Selected = True
                        Return 1
                    End If
                End If
            End If
            Return -1
        Catch ex As Exception
            errWindow.errDebug(objDropDownList.Page, _
                               errWindow.ErrorType.DropListSetVal, _
                               rmFunc(Global.ESWeb10.Resources.res.S00064, objDropDownList.ID.ToString, ex.Message))
            Return -1
        End Try
    End Function
    '创建dropList控件,该控件设置属性的值由strItem决定,
    '每个值中存在:分开的,分开的左边视为Val,创建的列表项的value,右边视为Text列表框项的text值.
    '若不存在:分隔，直接用这列值创建列表项.
    'defaultVal:若该值与某一列的左边val值相等,设置次项为默认项.否则默认List的第一个为默认项false
    Public Shared Sub CreateDropListBydef(ByRef objDropDownList As DropDownList, _
                                        ByVal strItemList As String, _
                                        Optional ByVal defaultVal As String = "")
        Dim rm As System.Resources.ResourceManager = CType(objDropDownList.Page.Application("RM"), System.Resources.ResourceManager)
        Try
            ' Each comma-separated entry becomes an item. "v:t" gives value v and text t; a plain
            ' "v" uses v for both. Entries with more than one colon add no item. j records the
            ' split-list position of the last entry whose first part equals defaultVal after
            ' trimming, and stays 0 when nothing matches. On error the list is reduced to one
            ' placeholder item and the problem is reported.
            objDropDownList.Items.Clear()
            Dim li As ListItem
            Dim i, j As Integer
            Dim itemArr() As String
            Dim rtnItemArr() As String
            j = 0
            itemArr = Split(strItemList, ",")
            For i = 0 To itemArr.Length - 1
                rtnItemArr = Split(itemArr(i), ":")
                If rtnItemArr.Length = 2 Then
                    li = New ListItem
                    With li
                        .Value = rtnItemArr(0)
                        .Text = rtnItemArr(1)
                    End With
                    objDropDownList.Items.Add(li)
                ElseIf rtnItemArr.Length = 1 Then
                    objDropDownList.Items.Add(rtnItemArr(0))
                End If
                If String.Compare(rtnItemArr(0).Trim, defaultVal.Trim) = 0 Then
                    j = i
                End If
            Next
            objDropDownList.SelectedIndex = j
        Catch ex As Exception
            objDropDownList.Items.Clear()
            Dim li As New ListItem
            With li
                .Value = ""
                .Text = Global.ESWeb10.Resources.res.S00062
            End With
            objDropDownList.Items.Add(li)
            errWindow.errDebug(objDropDownList.Page, _
            errWindow.ErrorType.DropListDataBindByItemList, _
            rmFunc(Global.ESWeb10.Resources.res.S00065, objDropDownList.ID.ToString, ex.Message, strItemList))
        End Try
    End Sub
    ''' <summary>
    ''' Adds a "(D)" or "(A)" marker to the header of the column named in a sort string such as
    ''' "Name desc", and first strips an old marker from every header. Nothing changes when the
    ''' string is blank, sorting is off, or neither " desc" nor " asc" appears. The column name is
    ''' everything before the last space.
    ''' </summary>
    Public Shared Sub setGridHeaderText(ByRef dbGrid As DataGrid, ByVal strSortField As String)
        Dim i As Integer
        Try
            strSortField = strSortField.Trim
            If strSortField = "" Then Exit Sub
            If dbGrid.AllowSorting = False Then Exit Sub
            If strSortField.ToLower.IndexOf(" desc") = -1 And strSortField.ToLower.IndexOf(" asc") = -1 Then Exit Sub
            Dim myText As String
            Dim sortName As String
            Dim sortCh As String
            sortName = strSortField.Substring(0, strSortField.LastIndexOf(" "))
            If strSortField.ToLower.IndexOf(" desc") > -1 Then
                sortCh = "(D)"
            ElseIf strSortField.ToLower.IndexOf(" asc") > -1 Then
                sortCh = "(A)"
            Else
                Exit Sub
            End If
            If dbGrid.AutoGenerateColumns = False Then
                Dim columnNum As Integer = dbGrid.Columns.Count
                For i = 0 To columnNum - 1
                    myText = dbGrid.Columns(i).HeaderText.Trim
                    If myText <> "" Then
                        ' The marker is stripped only when the text is longer than the three
                        ' marker characters, so a header that consists of just "(D)" is left
                        ' alone.
                        If (myText.LastIndexOf("(D)") = myText.Length - 3 Or myText.LastIndexOf("(A)") = myText.Length - 3) And myText.Length > 3 Then
                            dbGrid.Columns(i).HeaderText = myText.Substring(0, myText.Length - 3)
                        End If
                        ' With declared columns, the match is on SortExpression, ignoring case,
                        ' and the header text is changed on the column definitions. The grid is
                        ' then rebound so the new text is rendered.
                        If String.Compare(dbGrid.Columns(i).SortExpression, sortName, True) = 0 Then
                            dbGrid.Columns(i).HeaderText = dbGrid.Columns(i).HeaderText & sortCh
                        End If
                    End If
                Next
                Try
                    dbGrid.DataBind()
                Catch exp As HttpException
                    '当未进行数据绑定之前就调用grid.DataBind：出现此种异常
                    If exp.ErrorCode = "-2147467259 " Then
                        dbGrid.CurrentPageIndex = dbGrid.PageCount - 1
                    End If
                Finally
                    dbGrid.DataBind()
                End Try
            Else
                Dim tr As New TableRow
                If dbGrid.AllowPaging = False Then
                    tr = dbGrid.Controls(0).Controls(0)
                Else
                    tr = dbGrid.Controls(0).Controls(1)
                End If
                Dim columnNum As Integer = tr.Cells.Count
                For i = 0 To columnNum - 1
                    If tr.Cells(i).Controls.Count > 0 Then
                        If String.Compare(tr.Cells(i).Controls(0).GetType.Name, "linkbutton", True) = 0 Or String.Compare(tr.Cells(i).Controls(0).GetType.Name, "datagridlinkbutton", True) = 0 Then
                            myText = CType(tr.Cells(i).Controls(0), LinkButton).Text.Trim
                            If myText <> "" Then
                                If (myText.LastIndexOf("(D)") = myText.Length - 3 Or myText.LastIndexOf("(A)") = myText.Length - 3) And myText.Length > 3 Then
                                    CType(tr.Cells(i).Controls(0), LinkButton).Text = myText.Substring(0, myText.Length - 3)
                                End If
                                If String.Compare(myText, sortName, True) = 0 Then
                                    CType(tr.Cells(i).Controls(0), LinkButton).Text = myText & sortCh
                                End If
                            End If
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            errWindow.errDebug(dbGrid.Page, errWindow.ErrorType.SetGridHeader, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Sets Enabled to False on direct children whose lower-case type name appears in the
    ''' pipe-delimited list, and recurses into nested Panels. Late binding under Option Strict Off
    ''' lets one assignment serve every listed type. Controls inside other kinds of containers are
    ''' not reached.
    ''' </summary>
    Public Shared Overloads Sub setPanelDisabled(ByRef pal As Web.UI.WebControls.Panel)
        Dim strEnabledControls As String = "|dropdownlist|textbox|radiobutton|htmlinputtext|datagrid|"
        For Each item As Object In pal.Controls
            Dim itemTypeName As String = item.GetType.Name.ToLower
            If strEnabledControls.IndexOf("|" & itemTypeName & "|") <> -1 Then
                item.enabled = False
            End If
            If itemTypeName = "panel" Then
                Dim p As Web.UI.WebControls.Panel = item
                setPanelDisabled(p)
                item = p
            End If
        Next
    End Sub
    ''' <summary>
    ''' Replaces each "@" in turn with the next parameter in square brackets. For example, "Error @
    ''' in @" with "a","b" gives "Error [a] in [b]". Leftover "@" signs stay when there are fewer
    ''' parameters, and extra parameters are ignored. Each search starts again at the beginning of
    ''' the string, so an "@" inside an inserted value is taken by the next parameter.
    ''' </summary>
    Public Shared Overloads Function rmFunc(ByVal s As String, ByVal ParamArray Params() As String) As String
        If IsArray(Params) Then
            Dim intUbound As Integer
            intUbound = UBound(Params)
            Dim index As Integer
            Dim i As Integer
            For i = 0 To intUbound
                index = InStr(1, s, "@")
                If index > 0 Then
                    s = Mid(s, 1, index - 1) + "[" + Params(i) + "]" + Mid(s, index + 1)
                Else
                    Exit For
                End If
            Next
        End If
        Return s
    End Function
    ''' <summary>
    ''' Same substitution as rmFunc, but each parameter is wrapped in angle brackets instead of
    ''' square brackets.
    ''' </summary>
    Public Shared Overloads Function rmFunc1(ByVal s As String, ByVal ParamArray Params() As String) As String
        If IsArray(Params) Then
            Dim intUbound As Integer
            intUbound = UBound(Params)
            Dim index As Integer
            Dim i As Integer
            For i = 0 To intUbound
                index = InStr(1, s, "@")
                If index > 0 Then
                    s = Mid(s, 1, index - 1) + "<" + Params(i) + ">" + Mid(s, index + 1)
                Else
                    Exit For
                End If
            Next
        End If
        Return s
    End Function
    '将值作为日期插入单元格
    Public Shared Function setDateByValue(ByRef bookRoot As System.Xml.XmlElement) As Boolean
        ' Selects the text nodes of cells whose field has baseType 3. Returns False only when
        ' there are none. A numeric value attribute is converted through PubWeb.numToDate, and the
        ' result is written as the cell's display text when it parses as a date. Cells without a
        ' value attribute, or with a non-numeric one, keep their text.
        Dim myNodeList As System.Xml.XmlNodeList = bookRoot.SelectNodes("sheet/table/cell/text[../fld/@baseType='" & 3 & "']")
        If myNodeList.Count = 0 Then Return False
        Dim xn As System.Xml.XmlNode
        For Each xn In myNodeList
            Dim strValue As String
            Dim rtnDate As String = ""
            If Not xn.Attributes("value") Is Nothing Then
                strValue = xn.Attributes("value").Value
                If IsNumeric(strValue) Then
                    rtnDate = PubWeb.numToDate(strValue)
                End If
                If IsDate(rtnDate) Then
                    xn.InnerText = CDate(rtnDate)
                End If
            End If
        Next
        Return True
    End Function
    '将日期值设置为值
    Public Shared Function setValueByDate(ByRef bookRoot As System.Xml.XmlElement) As Boolean
        ' Reverse of setDateByValue. Each non-empty text that parses as a date is converted with
        ' PubWeb.dateToNum and stored in the value attribute, which is created when missing. The
        ' display text is left as it is.
        Dim myNodeList As System.Xml.XmlNodeList = bookRoot.SelectNodes("sheet/table/cell/text[../fld/@baseType='" & 3 & "']")
        If myNodeList.Count = 0 Then Return False
        Dim xn As System.Xml.XmlElement
        For Each xn In myNodeList
            Dim strValue As String
            Dim rtnNum As Double
            strValue = xn.InnerText
            If strValue <> "" Then
                If IsDate(strValue) Then
                    rtnNum = PubWeb.dateToNum(strValue)
                    If Not xn.Attributes("value") Is Nothing Then
                        xn.Attributes("value").Value = rtnNum
                    Else
                        xn.SetAttribute("value", rtnNum)
                    End If
                End If
            End If
        Next
        Return True
    End Function

    '给显示值添加千位符.
    Public Shared Function AddComma(ByRef bookRoot As System.Xml.XmlElement) As Boolean
        ' For baseType 1 fields, the numeric value attribute is formatted with thousands
        ' separators and up to four decimals and written as the display text. For example,
        ' 1234567.5 becomes "1,234,567.5" and 0 becomes "0". Non-numeric or missing values are
        ' skipped.
        Dim myNodeList As System.Xml.XmlNodeList = bookRoot.SelectNodes("sheet/table/cell/text[../fld/@baseType='" & 1 & "']")
        If myNodeList.Count = 0 Then Return False
        Dim xn As System.Xml.XmlNode
        Dim myNumber As String
        Dim myFormat As String
        For Each xn In myNodeList
            If xn.Attributes("value") Is Nothing Then Continue For
            myNumber = xn.Attributes("value").Value
            If IsNumeric(myNumber) Then
                myFormat = Format(CDbl(myNumber), "###,###,###,###,##0.####")
                xn.InnerText = myFormat
            End If
        Next
        Return True
    End Function
    '去掉数值中的千位符,直接将显示值填入value属性.
    Public Shared Function RemoveComma(ByRef bookRoot As System.Xml.XmlElement) As Boolean
        ' Display text that IsNumeric accepts, thousands separators included, goes through CDbl
        ' and back to a string. The plain number is written to both the value attribute and the
        ' text; for example, "1,234.5" becomes "1234.5".
        Dim myNodeList As System.Xml.XmlNodeList = bookRoot.SelectNodes("sheet/table/cell/text[../fld/@baseType='" & 1 & "']")
        If myNodeList.Count = 0 Then Return False
        Dim xn As System.Xml.XmlElement
        Dim myNumber, rtnS As String
        For Each xn In myNodeList
            myNumber = xn.InnerText
            If IsNumeric(myNumber) Then
                rtnS = CDbl(myNumber)
                '插入value值到xml
                If Not xn.Attributes("value") Is Nothing Then
                    xn.Attributes("value").Value = rtnS
                Else
                    xn.SetAttribute("value", rtnS)
                End If
                xn.InnerText = rtnS
            End If
        Next
        Return True
    End Function
    '获取排序条件的排序列和排序方式
    Public Shared Function getOrderInfo(ByVal sSort As String, ByRef sOrdByFLd As String, ByRef iOrdBy As Integer) As Boolean
        ' Splits a sort string into field and direction through the ByRef arguments. Empty input
        ' gives "" and 0; " desc" gives 2 and " asc" gives 1. The field is the text before the
        ' last space. A non-empty string with neither direction leaves both arguments unchanged.
        If sSort = "" Then
            sOrdByFLd = ""
            iOrdBy = 0
        ElseIf sSort.ToLower.IndexOf(" desc") = -1 And sSort.ToLower.IndexOf(" asc") = -1 Then
        Else
            sOrdByFLd = sSort.Substring(0, sSort.LastIndexOf(" "))
            If sSort.ToLower.IndexOf(" desc") > -1 Then iOrdBy = 2 Else If sSort.ToLower.IndexOf(" asc") > -1 Then iOrdBy = 1
        End If
    End Function
    '获取本机IP
    Public Shared Function GetIp(ByRef sIps As String, ByRef hostName As String) As String
        ' Only a loopback address is replaced. It becomes every address of this machine's DNS
        ' entry joined with "|", and hostName is set to the machine name. Any other address is
        ' returned as given, and hostName is left untouched.
        If sIps = "127.0.0.1" OrElse sIps = "::1" Then
            sIps = ""
            Dim myipHost As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(System.Environment.MachineName)
            hostName = System.Environment.MachineName
            Dim i As Integer
            Dim myIP As System.Net.IPAddress() = System.Net.Dns.GetHostEntry(System.Environment.MachineName).AddressList
            For i = 0 To myipHost.AddressList.Length - 1
                sIps = sIps & "|" & myipHost.AddressList(i).ToString
            Next
            ' Each address was added with a leading "|", so the first character is dropped.
            sIps = sIps.Substring(1)
            myIP = Nothing
        End If
        Return sIps
    End Function


    ''' <summary>
    ''' Serialises ArrayList, Hashtable or a type named "range" as a JSON array or object, recursing
    ''' into nested collections of those types. Any other top-level value just returns ToString.
    ''' Booleans become true/false, and values whose type name starts with "int" (Int16, Int32,
    ''' Int64) are written bare. Everything else, Double included, is quoted through
    ''' toJSON_toString. For example, an ArrayList of 1, "a" and True gives [1,"a",true] when
    ''' needESC is False.
    ''' </summary>
    Public Shared Function toJson(ByVal arr As Object, Optional ByVal needESC As Boolean = True) As String
        Dim needBracket As Boolean
        Dim seprateFlg As Long
        Dim en As IEnumerator
        Dim objValue As Object
        Dim val As String
        Dim key As String
        Dim mDay As String = arr.GetType.Name.ToLower
        Dim sb As New StringBuilder
        If mDay = "arraylist" Or mDay = "range" Or mDay = "hashtable" Then
            en = arr.GetEnumerator
        Else
            Return arr.ToString
        End If
        If mDay = "hashtable" Then
            sb.Append("{")
        Else
            sb.Append("[")
        End If
        seprateFlg = 0
        needBracket = True
        While (en.MoveNext)
            If seprateFlg = 1 Then
                sb.Append(",")
            End If
            seprateFlg = 1
            objValue = en.Current
            If mDay = "hashtable" Then
                ' Hashtable keys go through the same escaping and quoting as string values, so the
                ' output keeps the quoted-key form.
                key = CType(objValue.key, String)
                objValue = objValue.value
                key = toJSON_toString(key, needESC)
                sb.Append(key & ":")
            End If
            If objValue.GetType.Name.ToLower = "arraylist" Or objValue.GetType.Name.ToLower = "range" Or objValue.GetType.Name.ToLower = "hashtable" Then
                sb.Append(toJson(objValue, needESC))
            ElseIf (objValue.GetType.Name.ToLower = "boolean") Then
                If (objValue) Then
                    val = "true"
                Else
                    val = "false"
                End If
                sb.Append(val)
            Else
                val = objValue.ToString()
                needBracket = True
                If CStr(objValue.GetType.Name.ToLower.Substring(0, 3)) = "int" Then
                    needBracket = False
                End If
                If needBracket Then val = toJSON_toString(val, needESC)
                sb.Append(val)
            End If
        End While
        If mDay = "hashtable" Then
            sb.Append("}")
        Else
            sb.Append("]")
        End If
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Without needESC the value is escaped once and wrapped in plain quotes. With needESC it is
    ''' escaped twice and wrapped in \" so the text can sit inside another string literal; a"b
    ''' becomes \"a\\\"b\". setPrintProp relies on this when it embeds the JSON in an eval string.
    ''' </summary>
    Private Shared Function toJSON_toString(ByVal s As String, ByVal needESC As Boolean) As String
        s = toJSON_execTranslate(s)
        If needESC Then
            s = toJSON_execTranslate(s)
            s = "\""" & s & "\"""
        Else
            s = """" & s & """"
        End If
        Return s
    End Function
    Public Shared Function toJSON_execTranslate(ByVal s As String) As String
        ' Backslashes are doubled first so that the backslashes added by the later replacements
        ' are not doubled again. CRLF pairs are replaced before lone LF and CR, so a pair becomes
        ' "\n\r" rather than "\r\n".
        s = s.Replace("\", "\\")
        s = s.Replace(vbCrLf, "\n\r")
        s = s.Replace(vbLf, "\n")
        s = s.Replace(vbCr, "\r")
        s = s.Replace(Chr(8), "\b")
        s = s.Replace(Chr(9), "\t")
        s = s.Replace("""", "\""")
        Return s
    End Function

    '将json格式字符转化成对象(名字空间System.Collections下的对象).
    Public Shared Function JSONto(ByVal source As String) As Object
        ' Parses the JSON produced by toJson into ArrayList or Hashtable trees. Input starting
        ' with "[" or "{" is treated as a collection and its outer characters are removed. Any
        ' other input is a scalar: numeric text is returned unchanged, and other text has its
        ' double quotes removed by ESCalculator.clearDblMarks and its escapes undone by clearReg.
        ' Scalars always come back as strings, so {"a":1,"b":[2,3]} yields a Hashtable with a="1"
        ' and b=ArrayList("2","3").
        Dim blList, blHt As Boolean
        blList = False
        blHt = False
        If source.StartsWith("[") Then
            blList = True
            JSONto = New ArrayList
        ElseIf source.StartsWith("{") Then
            blHt = True
            JSONto = New Hashtable
        Else
            If Not IsNumeric(source) Then
                source = ESCalculator.clearDblMarks(source, "")
                source = clearReg(source)
            End If
            Return source
        End If
        source = source.Remove(source.Length - 1, 1)
        source = source.Remove(0, 1)
        Dim valArgs, val, key As String
        Dim indexCol As Integer
        Dim obj As Object
        ' An empty body such as "[]" or "{}" returns the empty collection without calling
        ' getArgToken.
        If source.Length = 0 Then Exit Function
        Dim keyObj As Object
        Do
            '取一个token
            valArgs = getArgToken(source)
            '如果源为数组,则作为数组Item
            If blList Then
                obj = JSONto(valArgs)
                JSONto.add(obj)
            ElseIf blHt Then
                '如果源是键值对,但键值被冒号中断,则重新将与key相连的部分赋值给valArgs
                indexCol = valArgs.IndexOf(":")
                ' The key is the text before the first colon with its quotes removed, so keys
                ' cannot contain a colon. A token without a colon is stored under key "". A
                ' repeated key overwrites the earlier value, so the last one wins.
                If indexCol < 0 Then
                    key = ""
                    val = valArgs
                Else
                    key = valArgs.Substring(0, indexCol)
                    key = ESCalculator.clearDblMarks(key, "")
                    val = valArgs.Substring(indexCol + 1)
                End If
                keyObj = JSONto(val)
                If JSONto.ContainsKey(key) Then
                    JSONto.Item(key) = keyObj
                Else
                    JSONto.add(key, keyObj)
                End If
            End If
        Loop Until source Is Nothing
    End Function

    ''' <summary>
    ''' Undoes toJSON_execTranslate. "\\" is first swapped for Chr(27) so its backslash cannot
    ''' combine with a following letter; for example, "a\\n" comes out as a backslash followed by n
    ''' rather than a newline. The placeholder is turned back into a single backslash last.
    ''' </summary>
    Public Shared Function clearReg(ByVal s As String) As String
        s = s.Replace("\\", Chr(27))
        s = s.Replace("\n", vbLf)
        s = s.Replace("\r", vbCr)
        s = s.Replace("\b", Chr(8))
        s = s.Replace("\t", Chr(9))
        s = s.Replace("\""", """")
        s = s.Replace(Chr(27), "\")
        Return s
    End Function

    ''' <summary>
    ''' Returns the text up to the first comma that is outside quotes and brackets, and leaves the
    ''' rest in s. A backslash skips the next character, so \" does not end a quoted run. For
    ''' example, s = "1,[2,3],4" yields "1", then "[2,3]", then "4" with s set to Nothing.
    ''' </summary>
    Private Shared Function getArgToken(ByRef s As String) As String
        If s.Length = 0 Then
            s = Nothing
            Return ""
        End If
        Dim currentPos As Integer = 0
        Dim strLen As Integer = s.Length
        Dim bolFlg As Boolean = False
        '是否括在大括号,及方括号中
        Dim braceFlag As Integer = 0
        Dim quoteFlag As Integer = 0
        Dim inChar, isChar As String
        isChar = ""
        Do Until bolFlg Or currentPos >= strLen
            inChar = s.Substring(currentPos, 1)
            currentPos = currentPos + 1
            If inChar = "\" Then
                currentPos = currentPos + 1
            Else
                If quoteFlag = 0 Then
                    Select Case inChar
                        Case """"
                            quoteFlag = 1
                        Case "{", "["
                            braceFlag = braceFlag + 1
                        Case "]", "}"
                            braceFlag = braceFlag - 1
                        Case ","
                            If braceFlag = 0 Then
                                bolFlg = True
                                ' Stepping back onto the comma excludes it from the token; the
                                ' remainder then starts just after it.
                                currentPos = currentPos - 1
                            End If
                    End Select
                ElseIf quoteFlag = 1 Then
                    If inChar = """" Then
                        quoteFlag = 0
                    End If
                End If
            End If
        Loop
        isChar = s.Substring(0, currentPos)
        If currentPos = strLen Then
            s = Nothing
        Else
            ' A comma that is the last character leaves s as "". The next call returns an empty
            ' token for it and then sets s to Nothing.
            If currentPos + 1 = strLen Then
                s = ""
            Else
                s = s.Substring(currentPos + 1)
            End If
        End If
        Return isChar
    End Function
    '将book对象存储到session中.
    '由于存储的修改更新到数据库之后,并不修改哈希表里的对象,因此每更新完数据库,都应该调用此方法把对象存储到session中.
    '保持系统的一致性.
    Public Shared Sub SaveBookToSession(ByRef page As Web.UI.Page, ByRef moBaseBook As BaseBook)
        ' Copies the book's state into a new BookData through toSession and stores it in the
        ' session table "bookDatas" under BookProp.kk. The table is created when absent, and an
        ' existing entry with the same key is replaced.
        Dim hBookDatas As Hashtable = CType(page.Session("bookDatas"), Hashtable)
        Dim keyBook As String
        Dim db As New BookData
        moBaseBook.toSession(db)
        If hBookDatas Is Nothing Then
            hBookDatas = New Hashtable
        End If
        With moBaseBook.BookProp
            keyBook = .kk
        End With
        If hBookDatas.ContainsKey(keyBook) Then
            hBookDatas(keyBook) = db
        Else
            hBookDatas.Add(keyBook, db)
        End If
        If Not hBookDatas Is Nothing Then
            page.Session("bookDatas") = hBookDatas
        End If
    End Sub
    '设置打印时候的属性.
    Public Shared Sub setPrintProp(ByRef page As Web.UI.Page, ByVal s As String)
        ' Reads per-sheet print settings from XML and emits a client script that assigns them to a
        ' page variable named printing. Each child of the root's first child is a sheet, keyed by
        ' its "sh" attribute. Header, footer and portrait (true when Orientation is "1") are
        ' always set. The four margin keys are set only when a Margin property exists; its
        ' pipe-separated point values are converted to centimetres.
        Dim xdoc As New XmlDocument
        If s.Length = 0 Then Exit Sub
        xdoc.XmlResolver = Nothing
        xdoc.LoadXml(s)
        If xdoc.DocumentElement.ChildNodes.Count = 0 Then Exit Sub
        Dim rtnHt As New Hashtable
        Dim propStr() As String = {"leftMargin", "topMargin", "rightMargin", "bottomMargin"}
        Dim oneSheetNode, propNode As XmlElement
        Dim propCol As Hashtable
        Dim propNodeVal() As String
        Dim j As Integer
        For Each oneSheetNode In xdoc.DocumentElement.FirstChild.ChildNodes
            propCol = New Hashtable
            propNode = oneSheetNode.SelectSingleNode("Prop[@PropName='WebPageHeader']")
            If Not propNode Is Nothing Then
                s = propNode.GetAttribute("PropValue1")
            Else
                s = ""
            End If
            propCol.Add("header", s)
            propNode = oneSheetNode.SelectSingleNode("Prop[@PropName='WebPageFooter']")
            If Not propNode Is Nothing Then
                s = propNode.GetAttribute("PropValue1")
            Else
                s = ""
            End If
            propCol.Add("footer", s)
            propNode = oneSheetNode.SelectSingleNode("Prop[@PropName='Orientation']")
            If Not propNode Is Nothing Then
                s = propNode.GetAttribute("PropValue1")
            Else
                s = ""
            End If
            propCol.Add("portrait", IIf(s = "1", True, False))
            propNode = oneSheetNode.SelectSingleNode("Prop[@PropName='Margin']")
            If Not propNode Is Nothing Then
                s = propNode.GetAttribute("PropValue1")
                propNodeVal = s.Split("|")
                For j = 0 To 3
                    propCol.Add(propStr(j), PointsToCentimeters(propNodeVal(j)))
                Next
            End If
            rtnHt.Add(oneSheetNode.GetAttribute("sh").ToString, propCol)
        Next
        s = "<script type='text/javascript' language='javascript'>"
        ' Because toJson escapes here, its quotes come out as \". The JavaScript string literal
        ' passed to eval turns them back into plain quotes before the object literal is evaluated.
        s += "printing=eval(""(" + publicCls.toJson(rtnHt) + ")"");"
        s += "</script>"
        page.ClientScript.RegisterClientScriptBlock(page.GetType, "setPrint", s)
    End Sub
    ''' <summary>
    ''' Multiplies by 0.035 and rounds to one decimal; for example, 72 points becomes 2.5.
    ''' </summary>
    Private Shared Function PointsToCentimeters(ByVal v As Double) As Double
        If IsNumeric(v) Then
            Return Math.Round((v * 0.035), 1)
        End If
    End Function
    ''' <summary>
    ''' Emits statements that overwrite fields of an existing client printing object from the
    ''' attributes of one element. Nothing is emitted when the element is missing, has no "set"
    ''' attribute, or has set = 0. way = 0 means portrait. Margins go through Val, so non-numeric
    ''' text becomes 0. The script is skipped when setPrintProp has already registered its
    ''' "setPrint" block.
    ''' </summary>
    Public Shared Sub setPrintSet1(ByRef page As Web.UI.Page, ByVal node As XmlElement)
        If node Is Nothing Then Exit Sub
        If node.Attributes.GetNamedItem("set") Is Nothing Then Exit Sub '节点不存在
        If node.GetAttribute("set") = 0 Then Exit Sub    '有开始设置选项
        Dim sbs As New System.Text.StringBuilder
        With sbs
            .Append("<script type='text/javascript' language='javascript'>" & vbCrLf)
            .Append("printing.header = """ & HttpUtility.JavaScriptStringEncode(node.GetAttribute("head")) & """;" & vbCrLf)
            .Append("printing.footer = """ & HttpUtility.JavaScriptStringEncode(node.GetAttribute("foot")) & """;" & vbCrLf)
            If node.GetAttribute("way") = 0 Then
                .Append("printing.portrait = true;" & vbCrLf)
            Else
                .Append("printing.portrait = false;" & vbCrLf)
            End If
            .Append("printing.leftMargin = " & Val(node.GetAttribute("l")) & ";" & vbCrLf)
            .Append("printing.rightMargin = " & Val(node.GetAttribute("r")) & ";" & vbCrLf)
            .Append("printing.topMargin = " & Val(node.GetAttribute("t")) & ";" & vbCrLf)
            .Append("printing.bottomMargin = " & Val(node.GetAttribute("b")) & ";" & vbCrLf)
            .Append(vbCrLf & "<")
            .Append("/script>" & vbCrLf)
        End With
        Dim str As String = sbs.ToString
        sbs = Nothing
        If Not page.ClientScript.IsClientScriptBlockRegistered("setPrint") Then
            page.ClientScript.RegisterStartupScript(page.GetType, "setPrint", str)
        End If
    End Sub
    '检入.
    Public Shared Sub checkInAtLeave(ByVal page As Web.UI.Page, ByVal bookKey As String, _
                                     Optional ByVal removeBookDataFromSession As Boolean = True, _
                                     Optional ByVal isLasKK As Boolean = False)
        ' The "dowi" session entry is cleared on every call unless isLasKK is set, and this
        ' happens before the early exits below.
        If Not isLasKK AndAlso page.Session("dowi") IsNot Nothing Then
            page.Session("dowi") = Nothing
        End If
        If page.Session("conn") Is Nothing Then Exit Sub
        If page.Session("bookDatas") Is Nothing Then Exit Sub
        Dim hBookDatas As Hashtable = CType(page.Session("bookDatas"), Hashtable)
        If hBookDatas.Count = 0 Then Exit Sub
        If Not hBookDatas.ContainsKey(bookKey) Then Exit Sub
        Dim conn As connInfo = CType(page.Session("conn"), connInfo)
        Dim moBookData As BookData = CType(hBookDatas(bookKey), BookData)
        ' The book is checked in through ESVbPub.checkInBook using the session connection. It is
        ' then removed from the session table only when removeBookDataFromSession is True.
        ESVbPub.checkInBook(conn, moBookData.thisBook, removeBookDataFromSession)
        If removeBookDataFromSession Then
            '从Session的bookDatas里移除moBaseBook
            DoRemoveBookDataFromSession(page, hBookDatas, bookKey)
        End If
    End Sub
    ''' <summary>
    ''' Removes the key from the table. The table is written back to Session only while it still has
    ''' entries.
    ''' </summary>
    Public Shared Sub DoRemoveBookDataFromSession(ByVal page As Web.UI.Page, ByRef hBookDatas As Hashtable, ByVal bookKey As String)
        hBookDatas.Remove(bookKey)
        If Not hBookDatas.Count = 0 Then
            '将BookDatas存入Session
            page.Session("bookDatas") = hBookDatas
        End If
    End Sub
    ''' <summary>
    ''' Builds a plain-text block: title, version, edition label and licence count, separated by
    ''' blank lines. The edition code "1", "2" or "3" maps to SE, EE or UE; anything else, including
    ''' non-numeric text, gives "Unknown Edition". A licence value of -1 is shown as "Unlimited".
    ''' </summary>
    Public Shared Function ShowVersionInfo(ByVal thisConn As connInfo, ByVal mRm As System.Resources.ResourceManager, _
                                           ByVal title As String) As String
        Dim rtnVersionInfo As String = String.Empty
        Dim LnpEdition, sEdition, LnpVer As String
        LnpEdition = ESVbPub.GetReg("edition")
        LnpVer = ESVbPub.GetReg("version")
        sEdition = String.Empty
        If IsNumeric(LnpEdition) Then
            If LnpEdition = "1" Then
                sEdition = "SE"
            ElseIf LnpEdition = "2" Then
                sEdition = "EE"
            ElseIf LnpEdition = "3" Then
                sEdition = "UE"
            Else
                sEdition = "Unknown Edition"
            End If
        Else
            sEdition = "Unknown Edition"
        End If
        rtnVersionInfo = title + vbCrLf + vbCrLf
        rtnVersionInfo = rtnVersionInfo & "Version：" & LnpVer & vbCrLf + vbCrLf
        rtnVersionInfo = rtnVersionInfo + sEdition + vbCrLf
        rtnVersionInfo = rtnVersionInfo & "License：" & _
        IIf(thisConn.m_login.un = -1, "Unlimited", thisConn.m_login.un)
        Return rtnVersionInfo
    End Function
    '创建分组的过滤器
    Public Shared Function makeGrpFilter(ByVal fldIds As String, ByVal fldVs As String, Optional ByVal isView As Boolean = False) As String
        ' Splits ids and values on "_$" and pairs them by position into cond elements with op "=".
        ' Only pairs before the last separator are used, so each pair must be followed by "_$".
        ' For example, "a_$b_$" with "1_$2_$" gives conditions a=1 and b=2. Input with no
        ' separator returns "".
        If fldIds Is Nothing OrElse fldIds.Length = 0 Then Return ""
        If fldVs Is Nothing OrElse fldVs.Length = 0 Then Return ""
        Dim xdoc As New XmlDocument

        Dim arrfid, arrfv
        arrfid = Split(fldIds, "_$")
        arrfv = Split(fldVs, "_$")
        Dim i, ubd As Integer
        Dim f, v As String
        ubd = UBound(arrfid)
        If ubd > UBound(arrfv) Then ubd = UBound(arrfv)
        If ubd = 0 Then Return ""

        Dim elConds As XmlElement
        Dim elCond As XmlElement
        elConds = xdoc.CreateElement("conds")
        For i = 0 To ubd - 1
            'fld name
            f = arrfid(i)
            v = arrfv(i)
            elCond = xdoc.CreateElement("cond")
            elConds.AppendChild(elCond)

            With elCond
                .SetAttribute("f", f)
                .SetAttribute("op", "=")
                .SetAttribute("v", v)
            End With
        Next
        Return elConds.OuterXml
    End Function
    ''' <summary>
    ''' Loads the grid style from the ESWCom10 component for the session state and fills a
    ''' styleInfo. Empty strings and zeros are replaced by the defaults shown. The result is stored
    ''' in Session("GridStyleStructure"), which DataStyleSet and SetGridWrapOrNo consume. If the
    ''' component reports failure, the error is shown and nothing is stored.
    ''' </summary>
    Public Shared Sub ReturnStr(ByRef thisconn As connInfo, ByRef page As Web.UI.Page)
        Dim thisstyle As New inc.styleInfo
        With thisstyle
            Dim mCom As ESWCom10.DataGridStyle = New ESWCom10.DataGridStyleClass()
            mCom.conn(thisconn.m_state)
            If (Not mCom.ReturnValue()) Then
                errWindow.errDebug(page, mCom.errNumber, mCom.errDesc)
                Exit Sub
            End If
            .thBgColor = IIf(mCom.Titbackcolor = "", "#c9d7e4", mCom.Titbackcolor)
            .thbgFontColor = IIf(mCom.TitFontcolor = "", "#000000", mCom.TitFontcolor)
            .thbgFontName = IIf(mCom.TitFontname = vbNullString, Global.ESWeb10.Resources.res.S00572, mCom.TitFontname)
            .thbgFontSize = IIf(mCom.TitFontsize = 0, 12, mCom.TitFontsize)
            .theight = IIf(mCom.TitHeight = 0, 24, mCom.TitHeight)
            .setBold = IIf(mCom.TitBold = 0, 0, mCom.TitBold)
            .setItalic = IIf(mCom.TitItalic = 0, 0, mCom.TitItalic)
            .setOverline = IIf(mCom.TitOverline = 0, 0, mCom.TitOverline)
            .setUnderline = IIf(mCom.TitUnderline = 0, 0, mCom.TitUnderline)
            .setStrikeout = IIf(mCom.TitStrikeout = 0, 0, mCom.TitStrikeout)
            .setClrj = IIf(mCom.TitClrj = 0, 0, mCom.TitClrj)

            .HbgColor = IIf(mCom.CInBackcolor = "", "#ffffff", mCom.CInBackcolor)
            .HbgFontColor = IIf(mCom.CInFontcolor = "", "#000000", mCom.CInFontcolor)
            .HbgFontName = IIf(mCom.CInFontname = "", Global.ESWeb10.Resources.res.S00572, mCom.CInFontname)
            .HbgFontSize = IIf(mCom.CInFontsize = 0, 12, mCom.CInFontsize)
            .Htheight = IIf(mCom.CInHeight = 0, 24, mCom.CInHeight)
            .setHBold = IIf(mCom.CInBold = 0, 0, mCom.CInBold)
            .setHItalic = IIf(mCom.CInItalic = 0, 0, mCom.CInItalic)
            .setHOverline = IIf(mCom.CInOverline = 0, 0, mCom.CInOverline)
            .setHUnderline = IIf(mCom.CInUnderline = 0, 0, mCom.CInUnderline)
            .setHStrikeout = IIf(mCom.CInStrikeout = 0, 0, mCom.CInStrikeout)
            .setHClrj = IIf(mCom.CInClrj = 0, 0, mCom.CInClrj)
            .setHWeight = IIf(mCom.CInWidthFlag = 0, 0, mCom.CInWidthFlag)

            .thselBgColor = IIf(mCom.CInSelect = "", "#c9d7e4", mCom.CInSelect)
            .thoverColor = IIf(mCom.CInOver = "", "#E1E8EF", mCom.CInOver)
            .thoutColor = IIf(mCom.CInBackcolor = "", "#FFF5D7", mCom.CInBackcolor)
            .turnColor1 = IIf(mCom.CInTurnOne = "", "white", mCom.CInTurnOne)
            .turnColor2 = IIf(mCom.CInTurnTwo = "", "#E1E8EF", mCom.CInTurnTwo)
            .turnflag = IIf(mCom.CInStyleFlag = 0, 0, mCom.CInStyleFlag)
            .pageSize = IIf(mCom.CInRowNum = 0, "20", mCom.CInRowNum)
        End With
        page.Session("GridStyleStructure") = thisstyle
    End Sub
    '检查IP列表格式.
    'IP列表内的分隔符统一为竖线符"|".
    'ip地址不允许如xxx.*,*.xxx.*这样的格式.
    'IP地址允许如xxx.xxx.xxx.*,xxx.xxx.xxx.0-54.
    Public Shared Function checkIPList(ByVal ipList As String, ByRef errList As String) As Boolean
        ' Returns True only when every "|"-separated entry, after trimming, passes
        ' checkIpPatternValid. Each failing entry is appended to errList with " , " between
        ' entries, added to whatever errList already holds.
        Dim arrIps() As String
        arrIps = Split(ipList, "|")
        checkIPList = True
        Dim i As Integer
        Dim ipCurrent As String
        For i = 0 To UBound(arrIps)
            ipCurrent = arrIps(i).Trim
            If Not checkIpPatternValid(ipCurrent) Then
                checkIPList = False
                If errList = "" Then
                    errList = ipCurrent
                Else
                    errList = errList + " , " + ipCurrent
                End If

            End If
        Next
        Return checkIPList
    End Function
    ''' <summary>
    ''' An entry needs exactly four dot-separated parts. Only the last part may be a wildcard or a
    ''' range; every earlier part must be a plain number.
    ''' </summary>
    Private Shared Function checkIpPatternValid(ByVal ipAddr As String) As Boolean
        Dim arrParts() As String, i As Integer
        arrParts = Split(ipAddr, ".")
        If UBound(arrParts) <> 3 Then
            Return False
        Else
            Dim lastIndex As Integer = UBound(arrParts)
            Dim currentSect As String
            checkIpPatternValid = True
            For i = 0 To UBound(arrParts)
                currentSect = arrParts(i)
                If Not checkIpPart(currentSect, i = lastIndex) Then
                    checkIpPatternValid = False
                    Exit Function
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' A part is valid when it is numeric, at most three characters long, and between 0 and 255.
    ''' Only the last part may also be "*" or a range "x-y" with both ends in 0..255 and x strictly
    ''' less than y. For example, "0-54" passes, while "54-54" and "9-1" fail.
    ''' </summary>
    Private Shared Function checkIpPart(ByVal ipPart As String, Optional ByVal lastPart As Boolean = False) As Boolean
        ipPart = ipPart.Trim
        checkIpPart = False
        If IsNumeric(ipPart) Then
            If Len(ipPart) <= 3 Then
                If CInt(ipPart) >= 0 And CInt(ipPart) <= 255 Then
                    checkIpPart = True
                End If
            End If
        End If
        If Not lastPart Then Exit Function
        If ipPart = "*" Then
            checkIpPart = True
            Exit Function
        End If
        Dim arrPart() As String
        arrPart = Split(ipPart, "-")
        If UBound(arrPart) = 1 Then
            Dim firstPart As String
            Dim secondPart As String
            Dim flg As Boolean
            firstPart = arrPart(0)
            secondPart = arrPart(1)
            If IsNumeric(firstPart) And Len(firstPart) <= 3 _
                And IsNumeric(secondPart) And Len(secondPart) <= 3 Then
                Dim intPart1 As Integer = CInt(firstPart)
                Dim intPart2 As Integer = CInt(secondPart)
                flg = intPart1 >= 0 And intPart1 <= 255 And intPart2 >= 0 And intPart2 <= 255 And intPart1 < intPart2
                If flg Then
                    checkIpPart = True
                End If
            End If
        End If
    End Function

    '将xml的element转成json
    Public Shared Function Xml2Json(ByVal node As XmlElement, Optional ByVal needESC As Boolean = True) As String
        ' Converts an element to the shape {"name":[{attributes},[children]]}. Text children
        ' become quoted strings, and child elements are converted recursively. For example, <a
        ' x="1">t</a> gives {"a":[{"x":"1"},["t"]]}. Only double quotes in values are escaped: as
        ' \\" when needESC is set, otherwise as \".
        Dim ends As Integer
        Dim n As String
        Dim v As String
        '把属性转成json   ， 格式已经出现的有： json[{"attUI":[{"name":"attUI","category":"word"}]}
        Dim sb2 As StringBuilder
        Dim nodeV As XmlNodeList
        Dim arr As XmlAttributeCollection = node.Attributes
        Dim m_Enumerator As IEnumerator = arr.GetEnumerator
        Dim sb As New StringBuilder
        While m_Enumerator.MoveNext()
            n = CType(m_Enumerator.Current, XmlAttribute).Name
            v = CType(m_Enumerator.Current, XmlAttribute).Value
            If needESC Then
                v = v.Replace("""", "\\""")
            Else
                v = v.Replace("""", "\""")
            End If
            If sb.Length > 0 Then
                sb.Append(",")
            End If
            sb.Append("""" & n & """:""" & v & """")
        End While
        sb.Insert(0, "{")
        ' The trailing comma separates the attribute object from the children array that is
        ' appended next. An element with no children gets an empty array.
        sb.Append("},")
        '遍历子节点.
        If node.HasChildNodes Then
            sb2 = New StringBuilder
            nodeV = node.ChildNodes
            m_Enumerator = nodeV.GetEnumerator()
            ends = sb.Length - 1
            While m_Enumerator.MoveNext()
                If sb2.Length > 0 Then
                    sb2.Append(",")
                End If
                If TypeOf m_Enumerator.Current Is XmlText Then
                    v = CType(m_Enumerator.Current, XmlText).Data
                    If needESC Then
                        v = v.Replace("""", "\\""")
                    Else
                        v = v.Replace("""", "\""")
                    End If
                    sb2.Append("""" & v & """")
                Else
                    sb2.Append(Xml2Json(CType(m_Enumerator.Current, XmlElement), needESC))
                End If

            End While
            sb2.Insert(0, "[")
            sb2.Append("]")
            sb.Append(sb2)
        Else
            sb.Append("[")
            sb.Append("")
            sb.Append("]")
        End If
        '加上节点.
        sb.Insert(0, """" & node.Name & """:[")
        sb.Insert(0, "{")
        sb.Append("]}")
        Return sb.ToString
    End Function
    '检测html内容,html标记之外的的尖括号用&lt;和&gt;表示;html标记中的是允许的,否则用&lt;和&gt;转化.
    '将包含html允许的标记及文本的输出到rtnStr
    Public Shared Function checkHtmlContent(ByVal hContent As String)
        ' Parses the content as XML with a single root. The root's own tag is dropped and only its
        ' children are rebuilt through getNodeStr. Content that does not parse as XML is returned
        ' with every angle bracket entity-encoded.
        Dim aListMark As New ArrayList
        Dim doc As New XmlDocument()
        Dim xnode As XmlElement
        Dim rtnStr As String = String.Empty
        aListMark = getArrayMark()
        doc.XmlResolver = Nothing
        Try
            doc.LoadXml(hContent)
            xnode = doc.DocumentElement
            getNodeStr(xnode, aListMark, rtnStr)
            Return rtnStr
        Catch ex As Exception
            Return hContent.Replace("<", "&lt;").Replace(">", "&gt;")
        End Try
    End Function
    ''' <summary>
    ''' Elements whose exact, case-sensitive name is in the allowlist are rebuilt with their
    ''' attributes attribute-encoded, leaving out script attributes, and their children are
    ''' processed recursively. Any other element is written out entity-encoded as a whole, children
    ''' included. Text nodes are HTML-encoded. Comments, CDATA and other node types produce no
    ''' output.
    ''' </summary>
    Private Shared Sub getNodeStr(ByVal node As XmlNode, ByVal arrMark As ArrayList, Optional ByRef retStr As String = "")
        Dim xa As XmlAttribute
        Dim bolFlag As Boolean
        Dim xn As XmlNode
        For Each xn In node.ChildNodes
            If xn.NodeType = XmlNodeType.Element Then
                bolFlag = False
                If arrMark.IndexOf(xn.Name) <> -1 Then
                    bolFlag = True
                End If
                'bolFlag是标记节点是否是被允许的节点
                If bolFlag Then
                    retStr = retStr & "<" & xn.Name
                    For Each xa In xn.Attributes
                        If Not isScriptAttribute(xa) Then
                            retStr = retStr & " " & xa.Name & "=""" & HttpUtility.HtmlAttributeEncode(xa.Value) & """"
                        End If
                    Next
                    retStr = retStr & ">"
                    If xn.HasChildNodes Then
                        getNodeStr(xn, arrMark, retStr)
                    End If
                    retStr = retStr & "</" & xn.Name & ">"
                Else
                    '不被允许的被转义输出
                    retStr = retStr & xn.OuterXml.Replace("<", "&lt;").Replace(">", "&gt;")
                End If
            ElseIf xn.NodeType = XmlNodeType.Text Then
                '文本直接输出
                retStr = retStr & HttpUtility.HtmlEncode(xn.InnerText)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Flags any attribute whose name starts with "on", in any case. It also flags any attribute
    ''' whose value, after removing whitespace and control characters and lower-casing, starts with
    ''' javascript: or vbscript:; for example, " Java Script:x" becomes "javascript:x" and is
    ''' flagged.
    ''' </summary>
    Private Shared Function isScriptAttribute(ByVal xa As XmlAttribute) As Boolean
        If xa.Name.StartsWith("on", StringComparison.OrdinalIgnoreCase) Then Return True
        Dim sbv As New StringBuilder
        For Each ch As Char In xa.Value
            If Not Char.IsWhiteSpace(ch) AndAlso Not Char.IsControl(ch) Then sbv.Append(ch)
        Next
        Dim v As String = sbv.ToString.ToLowerInvariant
        Return v.StartsWith("javascript:") OrElse v.StartsWith("vbscript:")
    End Function
    ''' <summary>
    ''' Allowlist of element names that getNodeStr keeps as markup. Matching uses ArrayList.IndexOf,
    ''' so names are lower case and a repeated entry has no effect.
    ''' </summary>
    Private Shared Function getArrayMark()
        Dim arr As New ArrayList
        arr.Add("html")
        arr.Add("body")
        arr.Add("h1")
        arr.Add("h2")
        arr.Add("h3")
        arr.Add("h4")
        arr.Add("h5")
        arr.Add("h6")
        arr.Add("p")

        arr.Add("font")
        arr.Add("basefont")
        arr.Add("b")
        arr.Add("i")
        arr.Add("u")
        arr.Add("big")
        arr.Add("small")
        arr.Add("s")
        arr.Add("strike")
        arr.Add("tt")
        arr.Add("sub")
        arr.Add("sup")
        arr.Add("marquee")
        arr.Add("blink")

        arr.Add("br")
        arr.Add("nobr")
        arr.Add("wbr")

        arr.Add("em")
        arr.Add("strong")
        arr.Add("address")
        arr.Add("cite")
        arr.Add("code")
        arr.Add("kbd")

        arr.Add("a")
        arr.Add("map")
        arr.Add("area")
        arr.Add("button")

        arr.Add("table")
        arr.Add("tr")
        arr.Add("th")
        arr.Add("td")
        arr.Add("thead")
        arr.Add("caption")
        arr.Add("col")
        arr.Add("colgroup")

        arr.Add("center")
        arr.Add("spacer")

        arr.Add("hr")
        arr.Add("img")
        arr.Add("style")

        arr.Add("span")
        arr.Add("input")
        arr.Add("select")
        arr.Add("option")
        arr.Add("textarea")
        arr.Add("label")
        arr.Add("ol")
        arr.Add("ul")
        arr.Add("li")
        arr.Add("span")

        Return arr
    End Function
    ''' <summary>
    ''' Returns "no", "all", or "start,end" for the completed-item date window. When
    ''' Session("DoWiCond") is empty, the user's options decide. ShowDoneWi 1 gives "no", 0 gives
    ''' "all", and any other value builds a window of WiDateNum units of the kind given by
    ''' WiDateUnit. Otherwise the session value is used: either "all" or a comma-separated start and
    ''' end, where the end gets 23:59:59.
    ''' </summary>
    Public Shared Function getComFilter(ByRef thisconn As connInfo, ByRef page As Web.UI.Page) As String
        Dim myUser As ESSa11.ESUser = New ESSa11.ESUserClass
        Dim ot As ESSa11.CESType_UserOption
        Dim startDate, refDate As String
        Dim hisNum As Integer
        Dim baseDate As Date
        If page.Session("DoWiCond") = "" Then
            With myUser
                .conn(thisconn.m_state)
                ot = myUser.GetOption(CType(thisconn.m_state.userId, Short))
            End With
            If ot.ShowDoneWi = 1 Then
                Return "no"
            ElseIf ot.ShowDoneWi = 0 Then
                Return "all"
            Else
                ' Unit 7 counts years from January 1, 6 counts months from the first of the month,
                ' 5 counts weeks and 4 counts days. For example, months with a count of 3 start on
                ' the first day of the month two months back and end on the last day of the
                ' current month. An unrecognised unit leaves both ends empty, and the result is
                ' just a comma.
                Select Case ot.WiDateUnit
                    Case 7
                        hisNum = ot.WiDateNum
                        baseDate = DateAdd("yyyy", 0 - (hisNum - 1), Today())
                        '完成时间取间隔限制时间中的最新一天.
                        startDate = CStr(Year(baseDate)) + "-1-1"
                        refDate = CStr(Year(Today)) + "-12-31 23:59:59"
                    Case 6
                        '月
                        hisNum = ot.WiDateNum
                        baseDate = DateAdd("m", 0 - (hisNum - 1), Today())
                        startDate = CStr(Year(baseDate)) + "-" + _
                            CStr(Month(baseDate)) + "-1"
                        baseDate = DateAdd(DateInterval.Month, 1, Today)
                        ' The last day of the current month is found by going to the first day of
                        ' the next month and stepping back one day.
                        refDate = CStr(DateAdd(DateInterval.Day, -1, _
                                            DateSerial(Year(baseDate), _
                                                        Month(baseDate), 1))) + " 23:59:59"
                    Case 5
                        '周
                        hisNum = ot.WiDateNum
                        startDate = CStr(DateAdd("ww", 0 - (hisNum - 1), Today()))
                        refDate = CStr(Today) + " 23:59:59"
                    Case 4
                        '日
                        hisNum = ot.WiDateNum
                        startDate = CStr(DateAdd("d", 0 - (hisNum - 1), Today()))
                        refDate = CStr(Today) + " 23:59:59"
                End Select
            End If
        Else
            '如果DoWiCond为all 就返回.
            If page.Session("DoWiCond") = "all" Then Return "all"
            Dim arrDateStr = Split(page.Session("DoWiCond"), ",")
            If arrDateStr(0) <> "" Then startDate = arrDateStr(0)
            If arrDateStr(1) <> "" Then refDate = arrDateStr(1) & " 23:59:59"
        End If
        Return startDate + "," + refDate
    End Function
    ''' <summary>
    ''' Combines getComFilter with the group filter XML in Session("grpFilter"). "all" returns the
    ''' stored filter unchanged, and "no" is passed through. Otherwise the first date is added as
    ''' wi.comDate &gt;= and the second as wi.comDate &lt;= to the stored conds, or to a new conds
    ''' element when the filter is empty. The result is "" when no condition exists.
    ''' </summary>
    Public Shared Function getComFilterXml(ByRef thisconn As connInfo, ByRef page As Web.UI.Page) As String
        Dim mydate As String
        Dim maxDate, minDate As String
        Dim xdoc As New XmlDocument
        Dim nodeMax As XmlElement
        Dim nodeMin As XmlElement
        Dim conds As XmlElement
        mydate = getComFilter(thisconn, page)

        If mydate = "all" Then
            Return page.Session("grpFilter")
        ElseIf mydate = "no" Then
            Return "no"
        Else
            Dim arrDate = Split(mydate, ",")
            maxDate = arrDate(0)
            minDate = arrDate(1)

            If page.Session("grpFilter") = "" Then
                conds = xdoc.CreateElement("conds")
            Else
                xdoc.LoadXml(CType(page.Session("grpFilter"), String))
                conds = xdoc.DocumentElement
            End If

            '文件的日期就为当前日期到
            If maxDate <> "" Then
                nodeMax = xdoc.CreateElement("cond")
                conds.AppendChild(nodeMax)
                With nodeMax
                    .SetAttribute("f", "wi.comDate")
                    .SetAttribute("op", ">=")
                    .SetAttribute("v", maxDate)
                End With
            End If

            If minDate <> "" Then
                nodeMin = xdoc.CreateElement("cond")
                conds.AppendChild(nodeMin)
                With nodeMin
                    .SetAttribute("f", "wi.comDate")
                    .SetAttribute("op", "<=")
                    .SetAttribute("v", minDate)
                End With
            End If
            If conds.HasChildNodes Then
                Return conds.OuterXml
            Else
                Return ""
            End If
        End If
    End Function
    ''' <summary>
    ''' CInt rounds, so a value counts as an integer only when rounding leaves it unchanged. For
    ''' example, "5.0" gives True and "1.1" gives False. Numbers outside the Integer range make CInt
    ''' throw an overflow exception.
    ''' </summary>
    Public Shared Function IsInteger(ByVal Expression As Object) As Boolean
        If Not IsNumeric(Expression) Then Return False
        Return CDbl(Expression) = CInt(Expression)
    End Function
    ''' <summary>
    ''' Asserts IsInteger on sample strings and prints a value/result/expected table to the debug
    ''' output. Cases such as "-1.000000000000001" check that tiny fractions are not rounded away by
    ''' the Double comparison.
    ''' </summary>
    Public Shared Sub Test_IsInteger()
        Dim sb As New System.Text.StringBuilder
        sb.Append("v" & vbTab & "Return" & vbTab & "Expected" & vbCrLf)
        Dim v As String
        v = "0"
        Diagnostics.Debug.Assert(IsInteger(v) = True)
        sb.Append("" & v & vbTab & IsInteger(v).ToString & vbTab & "True" & vbCrLf)

        v = "5"
        Diagnostics.Debug.Assert(IsInteger(v) = True)
        sb.Append("" & v & vbTab & IsInteger(v).ToString & vbTab & "True" & vbCrLf)

        v = "5.0"
        Diagnostics.Debug.Assert(IsInteger(v) = True)
        sb.Append("" & v & vbTab & IsInteger(v).ToString & vbTab & "True" & vbCrLf)

        v = "-1"
        Diagnostics.Debug.Assert(IsInteger(v) = True)
        sb.Append("" & v & vbTab & IsInteger(v).ToString & vbTab & "True" & vbCrLf)

        v = "-1.0"
        Diagnostics.Debug.Assert(IsInteger(v) = True)
        sb.Append("" & v & vbTab & IsInteger(v).ToString & vbTab & "True" & vbCrLf)

        v = "0.0"
        Diagnostics.Debug.Assert(IsInteger(v) = True)
        sb.Append("" & v & vbTab & IsInteger(v).ToString & vbTab & "True" & vbCrLf)

        v = "0.1"
        Diagnostics.Debug.Assert(IsInteger(v) = False)
        sb.Append("" & v & vbTab & IsInteger(v).ToString & vbTab & "False" & vbCrLf)

        v = "1.1"
        Diagnostics.Debug.Assert(IsInteger(v) = False)
        sb.Append("" & v & vbTab & IsInteger(v).ToString & vbTab & "False" & vbCrLf)

        v = "-1.1"
        Diagnostics.Debug.Assert(IsInteger(v) = False)
        sb.Append("" & v & vbTab & IsInteger(v).ToString & vbTab & "False" & vbCrLf)

        v = "-0.000000000000001"
        Diagnostics.Debug.Assert(IsInteger(v) = False)
        sb.Append("" & v & vbTab & IsInteger(v).ToString & vbTab & "False" & vbCrLf)

        v = "-1.000000000000001"
        Diagnostics.Debug.Assert(IsInteger(v) = False)
        sb.Append("" & v & vbTab & IsInteger(v).ToString & vbTab & "False" & vbCrLf)

        v = "ss"
        Diagnostics.Debug.Assert(IsInteger(v) = False)
        sb.Append("" & v & vbTab & IsInteger(v).ToString & vbTab & "False" & vbCrLf)
        Diagnostics.Debug.Print(sb.ToString)
    End Sub
    '如果是数字 并且是小数，格式为 #.#
    Public Shared Function IsDecimal(ByVal Expression As Object) As Boolean
        ' Requires digits, a dot and digits, with no sign. For example, "5.0" matches, while "5",
        ' "-1.5" and ".5" do not; values that fail IsNumeric return False first.
        Dim r As New System.Text.RegularExpressions.Regex("^(\d+)(\.\d+)$")
        If Not IsNumeric(Expression) Then Return False
        Return r.IsMatch(Trim(CStr(Expression)))

    End Function
    ''' <summary>
    ''' Dispatches on the protocol name, ignoring case, and returns the reply document as XML text.
    ''' An unrecognised protocol leaves the empty document in place, so the result is an empty
    ''' string.
    ''' </summary>
    Public Shared Function InvokeWebServices(ByVal url As String, _
                                       ByVal methodName As String, _
                                       ByVal protocols As String, _
                                       ByVal params As Hashtable) As String
        Dim result As String = String.Empty

        Dim retDoc As XmlDocument = New XmlDocument()
        If protocols.ToLower = "post" Then
            retDoc = QueryPostWebService(url, methodName, params)
        ElseIf protocols.ToLower = "get" Then
            retDoc = QueryGetWebService(url, methodName, params)
        ElseIf protocols.ToLower = "soap" Then
            retDoc = QuerySoapWebService(url, methodName, params)
        End If

        result = retDoc.OuterXml
        Return result

    End Function

    ''' <summary>
    ''' Cache of SOAP target namespaces keyed by service URL, shared by all callers in the
    ''' application domain. Once a URL is cached, its WSDL is not fetched again.
    ''' </summary>
    Private Shared _xmlNamespaces As Hashtable = New Hashtable()

    ''' <summary>
    ''' Posts the form-encoded parameters to URL/MethodName and parses the reply body as XML.
    ''' </summary>
    Private Shared Function QueryPostWebService(ByVal URL As String, ByVal MethodName As String, ByVal Pars As Hashtable)

        Dim request As HttpWebRequest = CType(WebRequest.Create(URL & "/" & MethodName), HttpWebRequest)
        request.Method = "POST"
        request.ContentType = "application/x-www-form-urlencoded"
        SetWebRequest(request)
        Dim data As Byte() = EncodePars(Pars)
        WriteRequestData(request, data)
        Return ReadXmlResponse(request.GetResponse())

    End Function


    ''' <summary>
    ''' Sends the parameters in the query string of URL/MethodName and parses the reply body as XML.
    ''' </summary>
    Private Shared Function QueryGetWebService(ByVal URL As String, ByVal MethodName As String, ByVal Pars As Hashtable)

        Dim request As HttpWebRequest = CType(WebRequest.Create(URL & "/" & MethodName & "?" & ParsToString(Pars)), HttpWebRequest)
        request.Method = "GET"

        request.ContentType = "application/x-ww-form-urlencoded"
        SetWebRequest(request)

        Return ReadXmlResponse(request.GetResponse())

    End Function


    ''' <summary>
    ''' Uses the cached namespace when there is one; otherwise reads it from the service's WSDL
    ''' before making the call.
    ''' </summary>
    Private Shared Function QuerySoapWebService(ByVal URL As String, ByVal MethodName As String, ByVal Pars As Hashtable) As XmlDocument

        If _xmlNamespaces.ContainsKey(URL) Then

            Return QuerySoapWebService(URL, MethodName, Pars, _xmlNamespaces(URL).ToString())

        Else

            Return QuerySoapWebService(URL, MethodName, Pars, GetNamespace(URL))

        End If

    End Function


    ''' <summary>
    ''' The SOAPAction header is the namespace joined to the method name with exactly one "/",
    ''' wrapped in single quotes. The reply's first element under the first element of soap:Body
    ''' holds text that is parsed as an XML fragment inside a &lt;root&gt; element. If the request
    ''' throws, the exception is discarded and the empty document is searched.
    ''' </summary>
    Private Shared Function QuerySoapWebService(ByVal URL As String, ByVal MethodName As String, ByVal Pars As Hashtable, ByVal XmlNs As String) As XmlDocument

        _xmlNamespaces(URL) = XmlNs

        Dim request As HttpWebRequest = CType(WebRequest.Create(URL), HttpWebRequest)
        request.Method = "POST"
        request.ContentType = "text/xml;charset=utf-8"
        request.Headers.Add("SOAPAction", "'" & XmlNs & IIf(XmlNs.EndsWith("/"), "", "/") & MethodName & "'")

        SetWebRequest(request)

        Dim data As Byte() = EncodePrasToSoap(Pars, XmlNs, MethodName)
        WriteRequestData(request, data)

        Dim xmlReturn As XmlDocument = New XmlDocument()
        Dim xmlRtn As XmlDocument = New XmlDocument()
        Dim xmlNsMgr As XmlNamespaceManager
        Dim strRtn As String
        Try
            Dim response As WebResponse = request.GetResponse
            xmlReturn = CType(ReadXmlResponse(response), XmlDocument)
        Catch ex As Exception
            Dim re As String = ex.Message
        End Try
        xmlNsMgr = New XmlNamespaceManager(xmlReturn.NameTable)
        xmlNsMgr.AddNamespace("soap", "http://schemas.xmlsoap.org/soap/envelope/")
        strRtn = xmlReturn.SelectSingleNode("//soap:Body/*/*", xmlNsMgr).InnerText
        xmlRtn.LoadXml("<root>" & strRtn & "</root>")
        AddDelaration(xmlRtn)
        Return xmlRtn
    End Function

    Private Shared Sub SetWebRequest(ByVal request As HttpWebRequest)

        request.Credentials = CredentialCache.DefaultCredentials
        ' Timeout is in milliseconds, so requests are abandoned after 6 seconds.
        request.Timeout = 6000

    End Sub


    Private Shared Function EncodePars(ByVal Pars As Hashtable) As Byte()

        Return System.Text.Encoding.UTF8.GetBytes(ParsToString(Pars))

    End Function


    ''' <summary>
    ''' URL-encodes each key and value and joins the pairs with "&amp;", in Hashtable enumeration
    ''' order. For example, a key "q" with value "x y" gives "q=x+y". Each value's ToString is used.
    ''' </summary>
    Private Shared Function ParsToString(ByVal pars As Hashtable) As String

        Dim sb As StringBuilder = New StringBuilder()

        For Each key As String In pars.Keys

            If sb.Length > 0 Then
                sb.Append("&")
            End If

            sb.Append(HttpUtility.UrlEncode(key) & "=" & HttpUtility.UrlEncode(pars(key).ToString))

        Next

        Return sb.ToString()

    End Function


    Private Shared Sub WriteRequestData(ByVal request As HttpWebRequest, ByVal data() As Byte)

        ' ContentLength is set before the request stream is opened, as HttpWebRequest requires.
        request.ContentLength = data.Length
        Dim writer As IO.Stream
        writer = request.GetRequestStream()
        writer.Write(data, 0, data.Length)
        writer.Close()

    End Sub

    ''' <summary>
    ''' Reads the entire response as UTF-8 and loads it as XML, so a non-XML reply throws.
    ''' </summary>
    Private Shared Function ReadXmlResponse(ByVal response As WebResponse)

        Dim s As String

        Dim sr As IO.StreamReader = New IO.StreamReader(response.GetResponseStream(), System.Text.Encoding.UTF8)
        s = sr.ReadToEnd()
        sr.Close()

        Dim doc As XmlDocument
        doc = New XmlDocument()
        doc.XmlResolver = Nothing
        doc.LoadXml(s)

        Return doc
    End Function


    ''' <summary>
    ''' Fetches URL?WSDL and returns the first targetNamespace attribute found anywhere in the
    ''' document.
    ''' </summary>
    Private Shared Function GetNamespace(ByVal URL As String) As String
        Dim request As HttpWebRequest = CType(WebRequest.Create(URL & "?WSDL"), HttpWebRequest)

        SetWebRequest(request)

        Dim response As WebResponse = request.GetResponse()

        Dim sr As IO.StreamReader = New IO.StreamReader(response.GetResponseStream(), System.Text.Encoding.UTF8)

        Dim doc As XmlDocument = New XmlDocument()
        doc.XmlResolver = Nothing
        doc.LoadXml(sr.ReadToEnd())
        sr.Close()

        Return doc.SelectSingleNode("//@targetNamespace").Value

    End Function

    ''' <summary>
    ''' Builds the SOAP envelope. The method element carries the service namespace as its default
    ''' namespace, and each parameter becomes a child element named after its key. Its content is
    ''' the inner XML of the parameter's XmlSerializer output, produced by ObjectToSoapXml.
    ''' </summary>
    Private Shared Function EncodePrasToSoap(ByVal Pars As Hashtable, _
                                      ByVal XmlNs As String, ByVal MethodName As String) As Byte()


        Dim soapDoc As XmlDocument
        soapDoc = New XmlDocument()

        soapDoc.LoadXml("<soap:Envelope xmlns:xsi='http://www.w3.org/2001/XMLSchema-instance' xmlns:xsd='http://www.w3.org/2001/XMLSchema' xmlns:soap='http://schemas.xmlsoap.org/soap/envelope/'></soap:Envelope>")

        AddDelaration(soapDoc)

        Dim root As XmlElement
        Dim paras As XmlElement


        root = soapDoc.CreateElement("soap", "Body", "http://schemas.xmlsoap.org/soap/envelope/")
        paras = soapDoc.CreateElement(MethodName)
        paras.SetAttribute("xmlns", XmlNs)

        For Each key As String In Pars.Keys

            Dim para As XmlElement = soapDoc.CreateElement(key)
            para.InnerXml = ObjectToSoapXml(Pars(key))
            paras.AppendChild(para)

        Next

        root.AppendChild(paras)

        soapDoc.DocumentElement.AppendChild(root)

        Return System.Text.Encoding.UTF8.GetBytes(soapDoc.OuterXml)

    End Function


    ''' <summary>
    ''' Serialises the value with XmlSerializer for its runtime type and keeps only the inner XML of
    ''' the root. For example, the string "abc" becomes &lt;string&gt;abc&lt;/string&gt;, which
    ''' yields "abc".
    ''' </summary>
    Private Shared Function ObjectToSoapXml(ByVal o As Object) As String
        Dim mySerializer As XmlSerializer =
         New XmlSerializer(o.GetType)
        Dim ms As MemoryStream = New MemoryStream
        mySerializer.Serialize(ms, o)
        Dim doc As XmlDocument = New XmlDocument()
        doc.LoadXml(System.Text.Encoding.UTF8.GetString(ms.ToArray))

        If Not doc.DocumentElement Is Nothing Then
            Return doc.DocumentElement.InnerXml
        Else
            Return o.ToString()

        End If

    End Function


    ''' <summary>
    ''' Inserts a version 1.0, utf-8 declaration in front of the root element.
    ''' </summary>
    Private Shared Sub AddDelaration(ByVal doc As XmlDocument)
        Dim dec As XmlDeclaration = doc.CreateXmlDeclaration("1.0", "utf-8", String.Empty)
        doc.InsertBefore(dec, doc.DocumentElement)
    End Sub

    '设置datagrid的样式
    Public Shared Sub DataStyleSet(ByVal g As DataGrid, ByVal thisstyle As inc.styleInfo)


        ' Applies the header and item colours, fonts, heights and alignment from the session style
        ' record; a flag value of 1 switches a setting on. When header underline is off, the
        ' delUnderline CSS class is set instead of clearing Font.Underline. Heights go through
        ' Unit.Parse, so a plain number such as "24" means 24 pixels.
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
                .HeaderStyle.CssClass = "delUnderline"
            End If
            If thisstyle.setStrikeout = 1 Then
                .HeaderStyle.Font.Strikeout = True
            Else
                .HeaderStyle.Font.Strikeout = False
            End If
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
    ''' Keys are lower-cased, so ids that differ only in case share one counter. The counter is
    ''' reset to 0, or added when missing.
    ''' </summary>
    Public Shared Sub InitMaxCharCount(ByVal maxCharCount As Hashtable, ByVal id As String)
        If maxCharCount.ContainsKey(id.ToLower) Then
            maxCharCount(id.ToLower) = 0
        Else
            maxCharCount.Add(id.ToLower(), 0)
        End If
    End Sub
    '设置数据列表自动折行或者不折行
    Public Shared Sub SetGridWrapOrNo(ByVal g As DataGrid, ByVal thisstyle As inc.styleInfo, ByVal maxCharCount As Integer)
        ' setHWeight "1" gives a fixed 96% width. Otherwise the width in pixels is the character
        ' count times one less than the font size, taking the larger of the header and detail
        ' results. For example, 10 characters with sizes 12 and 14 give 110 and 130, so the width
        ' is 130.
        With g
            If thisstyle.setHWeight = "1" Then
                .Width = Unit.Parse("96%")
            Else
                Dim intCharCount As Integer = maxCharCount
                Dim fsHeader As Integer = CInt(intCharCount * (Val(thisstyle.thbgFontSize) - 1))
                Dim fsDetail As Integer = CInt(intCharCount * (Val(thisstyle.HbgFontSize) - 1))

                If fsHeader > fsDetail Then
                    .Width = Unit.Parse(fsHeader.ToString())
                Else
                    .Width = Unit.Parse(fsDetail.ToString())
                End If
            End If
        End With
    End Sub
End Class
