' Builds a query-condition form for the session's report or view, and turns the user's choices
' into a filter XML string kept in the session. Page_Load rebuilds the table tCond on every
' request. setTConds or setVConds fetch the source, newTCond adds a heading row per table and
' newTCondRow adds one row of controls per field. The rows are numbered by the shared counter
' mRowIndex, so each control's ID suffix equals its row's index. On first load setTCondValue
' refills the controls from the saved XML; the query button validates, calls newXML to write that
' XML back to Session("DataCond"), and redirects to the calling page.
Imports ESCommon
Imports ESCore11
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml

Imports System
Imports System.Web

Partial Public Class Appfunc_dataCond
    Inherits ESBasePage

    ''' <summary>
    ''' Advances once per row added to tCond, starting at 0, so the suffix of every control ID built
    ''' from it equals that row's index in tCond.Rows; setTCondValue and newXML rely on this to find
    ''' a row's controls with FindControl(prefix &amp; i).
    ''' </summary>
    Dim mRowIndex As Integer = 0
    Public msBrowserLang As String = ""


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' isView is fixed on the first request and carried in ViewState, so postbacks keep
        ' building the same kind of table without reading the query string again.
        If Page.IsPostBack = False Then
            Me.ViewState("isView") = False
            If Not Request.QueryString("isView") Is Nothing Then
                If Request.QueryString("isView") = 1 Then
                    Me.ViewState("isView") = True
                End If
            End If

        End If

        ' The table is built in code, so it must be rebuilt on every request, postbacks included,
        ' before posted values and the button handler can reach its controls; numbering restarts
        ' because mRowIndex is a fresh field on each request.
        If Not Me.ViewState("isView") Then
            Call setTConds(Session("repref"))
        Else
            Call setVConds(Session("viewId"))
        End If
        ' Saved conditions are applied only on the first request; on postbacks the posted control
        ' values take over and are not overwritten.
        If Page.IsPostBack = False Then
            If Not Session("DataCond") Is Nothing Then
                If Session("DataCond") <> "" Then
                    Call setTCondValue(Session("DataCond"))
                End If
            End If
            ' Kept in ViewState because btnQry_Click runs on a postback and builds its redirect
            ' target from this value.
            Me.ViewState("aepUrl") = Request.QueryString("aepUrl")
            Page.DataBind()
        End If
    End Sub

    ''' <summary>
    ''' Loads the tables for the given reference (GetAll with createdOnly set to -1) and adds one
    ''' block of rows per table; tCond is cleared first, so a failed load, shown through errWindow,
    ''' or zero tables leave it empty.
    ''' </summary>
    Sub setTConds(ByVal repref As String)
        tCond.Controls.Clear()

        '从Excel模板获取表格标签
        Dim i As Integer, xlTabs As ESCore11.ESxlTables = New ESCore11.ESxlTables, xlTab As ESCore11.ESxlTable, f As ESCore11.CESType_FilterXlTable
        xlTabs.connect(thisConn.m_state)
        f.createdOnly = -1
        If xlTabs.GetAll(repref, , f.createdOnly) = False Then
            errWindow.errDebug(Me, CStr(xlTabs.errNumber - vbObjectError), xlTabs.errDescription, True)
            Exit Sub
        End If
        If xlTabs.Count = 0 Then Exit Sub

        ' The collection is indexed from 1 to Count.
        For i = 1 To xlTabs.Count
            xlTab = xlTabs.Item(i)

            Call newTCond(xlTab)
        Next

    End Sub

    ''' <summary>
    ''' Loads a single view by id and builds its block of rows; unlike setTConds it does not clear
    ''' tCond first, and a failed load shows the error and adds nothing.
    ''' </summary>
    Sub setVConds(ByVal viewId As String)
        Dim 视图 As ESCore11.ESQry = New ESCore11.ESQry
        视图.conn(thisConn.m_state)
        If 视图.GetOne(ESCore11.ESQryObjType.esqtView, viewId, 0, False) = False Then
            errWindow.errDebug(Me, CStr(视图.errNumber - vbObjectError), 视图.errDescription, True)
            Exit Sub
        End If

        Call newTCond(视图)
    End Sub

    ''' <summary>
    ''' Tab is late bound: a table from ESxlTables or a view query from ESQry, both supplying Name
    ''' and Id. It adds a heading row whose one cell holds the name and, in the tId attribute, the
    ''' id; a single-cell row is how setTCondValue and newXML tell headings from field rows, which
    ''' have seven cells.
    ''' </summary>
    Sub newTCond(ByVal Tab As Object)
        Dim tr As TableRow = New TableRow
        Dim td As TableCell = New TableCell

        With td
            .Text = Tab.Name
            .BackColor = Color.FromName(Application("thBgColor"))
            .ColumnSpan = 4
            .HorizontalAlign = HorizontalAlign.Center
            .Height = Unit.Pixel(20)

            .Attributes("tId") = Tab.Id
        End With

        tr.Cells.Add(td)
        tCond.Rows.Add(tr)
        mRowIndex = mRowIndex + 1

        '添加字段
        Dim i As Integer, xlFld As ESCore11.ESxlField, xlQry As ESCore11.ESQry, qryFld As ESCore11.ESQryFld
        ' Tables contribute only fields flagged IsFindFld and may show an alias; queries
        ' contribute all their fields under the data table name and show the field name.
        If TypeName(Tab).ToLower = "esxltableclass" Then
            Dim fldCount As Integer = Tab.Fields.Count
            For i = 1 To fldCount
                xlFld = Tab.Fields.Item(i)
                If xlFld.IsFindFld = False Then Continue For
                newTCondRow(Tab.name, xlFld.Name, xlFld.Id, CInt(xlFld.BaseType), xlFld.Alias)
                mRowIndex = mRowIndex + 1
            Next
        Else
            xlQry = Tab
            Dim fldCount As Integer = Tab.FldCount
            For i = 1 To fldCount
                qryFld = xlQry.fld(i)
                newTCondRow(xlQry.ds.dtName, qryFld.FldName, qryFld.FldId, CInt(qryFld.BaseType))
                mRowIndex = mRowIndex + 1
            Next
        End If

        tCond.Attributes.Add("style", "margin-top: 20px;border:1px;border-top:1px #666 solid;border-right:1px #666 solid;border-left:1px #666 solid;")
    End Sub

    ''' <summary>
    ''' Adds one field row of seven cells: a checkbox choosing the field, an operator list, two
    ''' value boxes, and three hidden cells with the field id, base type and name. Every ID is a
    ''' three-letter prefix, a name, an underscore and mRowIndex, because newXML turns the text
    ''' between the third character and the first underscore into an XML attribute name: chkAlias_4
    ''' gives Alias, cboop1_4 gives op1, lblrtfName_4 gives rtfName.
    ''' </summary>
    Sub newTCondRow(ByVal TabName As String, ByVal fldName As String, ByVal fldId As Long, ByVal FldBaseType As Integer, Optional ByVal fldAlias As String = "")
        Dim tr As TableRow = New TableRow
        Dim td As TableCell = New TableCell
        Dim chk As CheckBox = New CheckBox

        With chk
            .ID = "chkAlias_" & mRowIndex
            If fldAlias = "" Then fldAlias = fldName
            .Text = fldAlias
        End With

        td.Controls.Add(chk)
        td.Wrap = False
        tr.Cells.Add(td)


        td = New TableCell
        Dim cbo As DropDownList = New DropDownList
        With cbo
            .ID = "cboop1_" & mRowIndex

            .Page = Page
            ' The items after the six symbols carry localized text after a colon; newXML stores
            ' the selected item's Value as op1 and passes its Text to ESVbPub.GetOp.
            Dim ops As String = "=,<>,>,>=,<,<=,between:" & mRm.GetString("S00287") & ",like:" & mRm.GetString("S00073") & ",is not null:" & mRm.GetString("S00285") & ",is null:" & mRm.GetString("S00286")
            ' Base type 2 defaults to like, every other type to =.
            Dim strDefault As String = IIf(FldBaseType = 2, "like", "=")
            publicCls.CreateDropListBydef(cbo, ops, strDefault)
        End With

        td.Controls.Add(cbo)
        tr.Cells.Add(td)


        td = New TableCell
        Dim txt As TextBox = New TextBox
        Dim txtId As String = "txtv1_" & mRowIndex
        With txt
            .ID = txtId
            .BorderStyle = BorderStyle.None
        End With
        td.Controls.Add(txt)

        insertValidatorObj(td, 1, FldBaseType, TabName, fldName, txtId)

        ' Base type 3 is handled as a date: a calendar icon plus a hidden companion box txtId_a
        ' starting at 1, which the onchange handler overwrites with chkDateType's result for the
        ' typed text; the validator from insertValidatorObj requires that companion to equal 1.
        If FldBaseType = 3 Then
            txt.Attributes.Add("onchange", "javascript:document.getElementById(""" & txtId & "_a"").value=chkDateType(document.getElementById(""" & txtId & """).value)")

            Dim img As HtmlControls.HtmlImage = New HtmlControls.HtmlImage
            With img
                .ID = "calIcon1_" & mRowIndex
                .Src = "../images/date.ico"
                .Border = 0
                .Style.Add("cursor", "pointer")
                .Attributes.Add("onmouseover", "javascript:calendarInit(""" & txtId & """, ""calIcon1_" & mRowIndex & """)")
            End With
            td.Controls.Add(img)

            txt = New TextBox
            With txt
                .ID = txtId & "_a"
                .Style.Add("display", "none")
                .Text = 1
            End With
            td.Controls.Add(txt)
        End If
        tr.Cells.Add(td)


        ' The second value box mirrors the first cell's setup under the txtv2 and calIcon2 IDs, so
        ' newXML writes it as v2.
        td = New TableCell
        txt = New TextBox
        txtId = "txtv2_" & mRowIndex
        With txt
            .ID = txtId
            .BorderStyle = BorderStyle.None
        End With
        td.Controls.Add(txt)

        insertValidatorObj(td, 2, FldBaseType, TabName, fldName, txtId)

        If FldBaseType = 3 Then
            txt.Attributes.Add("onchange", "javascript:document.getElementById(""" & txtId & "_a"").value=chkDateType(document.getElementById(""" & txtId & """).value)")

            Dim img As HtmlControls.HtmlImage = New HtmlControls.HtmlImage
            With img
                .ID = "calIcon2_" & mRowIndex
                .Src = "../images/date.ico"
                .Border = 0
                .Style.Add("cursor", "pointer")
                .Attributes.Add("onmouseover", "javascript:calendarInit(""" & txtId & """, ""calIcon2_" & mRowIndex & """)")
            End With
            td.Controls.Add(img)

            txt = New TextBox
            With txt
                .ID = txtId & "_a"
                .Style.Add("display", "none")
                .Text = 1
            End With
            td.Controls.Add(txt)
        End If
        tr.Cells.Add(td)


        td = New TableCell
        Dim lbl As Label = New Label
        txtId = "lblrtfId_" & mRowIndex
        With lbl
            .ID = txtId
            .Text = fldId
        End With
        td.Controls.Add(lbl)
        ' Hidden cells are not rendered, but their labels stay in the control tree, so newXML
        ' still reads them into the rtfId, dataType and rtfName attributes.
        td.Visible = False
        tr.Cells.Add(td)


        td = New TableCell
        lbl = New Label
        txtId = "lbldataType_" & mRowIndex
        With lbl
            .ID = txtId
            .Text = FldBaseType
        End With
        td.Controls.Add(lbl)
        td.Visible = False
        tr.Cells.Add(td)


        td = New TableCell
        lbl = New Label
        txtId = "lblrtfName_" & mRowIndex
        With lbl
            .ID = txtId
            .Text = fldName
        End With
        td.Controls.Add(lbl)
        td.Visible = False
        tr.Cells.Add(td)

        tCond.Rows.Add(tr)
    End Sub

    ''' <summary>
    ''' Adds a CompareValidator for base types 1 and 3 only; other types get no check. cellIdx
    ''' selects the first- or second-value message and keeps the ID unique, e.g. cpv2_4 for the
    ''' second box of row 4.
    ''' </summary>
    Sub insertValidatorObj(ByVal td As TableCell, ByVal cellIdx As Integer, ByVal baseType As Integer, ByVal tabName As String, ByVal fldName As String, ByVal strId As String)
        ' The CompareValidator control will be used to make sure
        ' the user enters a valid data into the text input control.

        Select Case baseType
            Case 1
                Dim compValidator As CompareValidator = New CompareValidator()
                With compValidator
                    ' Set up the ID and ControlToValidate
                    ' properties of the validator control.
                    .ID = "cpv" & cellIdx & "_" & mRowIndex
                    .Text = "*"

                    .Display = ValidatorDisplay.Dynamic
                    ' Set up the Error Message
                    ' and the text that will be
                    ' displayed by the vaidator control.
                    If (cellIdx = 1) Then
                        ' 请为文本框<name>设置数值
                        .ErrorMessage = "[" & tabName & "] - [" & fldName & "] " & mRm.GetString("S00074")
                    Else
                        .ErrorMessage = "[" & tabName & "] - [" & fldName & "] " & mRm.GetString("S00076")
                    End If

                    .ControlToValidate = strId
                    ' DataTypeCheck with Double accepts any text convertible to a number; an empty
                    ' box passes because CompareValidator skips blank input.
                    .Operator = ValidationCompareOperator.DataTypeCheck
                    .Type = ValidationDataType.Double


                    .Enabled = True
                    ' Set the visibility to true so
                    ' it can be viewed in the browser
                    .Visible = True
                End With

                ' And lastly we add the validator control
                ' declared here to the Controls collection
                ' of the container control.
                td.Controls.Add(compValidator)
            Case 3
                Dim compValidator As CompareValidator = New CompareValidator()

                With compValidator
                    .ID = "cpv" & cellIdx & "_" & mRowIndex
                    .Text = "*"

                    .Display = ValidatorDisplay.Dynamic
                    ' The date messages are filled in with today's short date through rmFunc.
                    If (cellIdx = 1) Then
                        ' 请为文本框<name>设置数值
                        .ErrorMessage = "[" & tabName & "] - [" & fldName & "] " & publicCls.rmFunc(mRm.GetString("S00075"), DateAndTime.Today.ToShortDateString())
                    Else
                        .ErrorMessage = "[" & tabName & "] - [" & fldName & "] " & publicCls.rmFunc(mRm.GetString("S00077"), DateAndTime.Today.ToShortDateString())
                    End If

                    ' The date check targets the hidden _a flag rather than the typed text and
                    ' passes only while the flag equals 1.
                    .ControlToValidate = strId & "_a"
                    .Operator = ValidationCompareOperator.Equal
                    .Type = ValidationDataType.Double
                    .ValueToCompare = 1

                    .Enabled = True
                    .Visible = True
                End With

                ' And lastly we add the validator control
                ' declared here to the Controls collection
                ' of the container control.
                td.Controls.Add(compValidator)
        End Select
    End Sub

    ''' <summary>
    ''' Refills rows from a filter XML produced by newXML: each field row whose heading name and
    ''' hidden rtfName match a cond element gets its checkbox ticked and its op1, v1 and v2
    ''' restored; unmatched rows stay as built. Attribute names are compared in lower case.
    ''' </summary>
    Sub setTCondValue(ByVal strXML As String)
        Dim xmlD As XmlDocument = New XmlDocument, xmlN As XmlNode, xmlE As XmlElement
        Dim i As Integer, tabName As String = ""
        ' With no resolver, external entities and DTD references in the stored string are not
        ' fetched.
        xmlD.XmlResolver = Nothing
        xmlD.LoadXml(strXML)
        xmlE = xmlD.DocumentElement

        Dim tr As TableRow
        For i = 0 To tCond.Rows.Count - 1
            tr = tCond.Rows(i)
            ' A single-cell row is a table heading; its text becomes the table name for the field
            ' rows that follow.
            If tr.Cells.Count = 1 Then
                tabName = tr.Cells(0).Text
                Continue For
            End If

            ' The row index i doubles as the ID suffix, so the hidden name label is found as
            ' lblrtfName_ & i.
            xmlN = xmlE.SelectSingleNode("cond[@rtTName='" & tabName & "'][@rtfName='" & CType(tr.FindControl("lblrtfName_" & i), Label).Text & "']")
            If xmlN Is Nothing Then Continue For

            CType(tr.FindControl("chkAlias_" & i), CheckBox).Checked = True

            Dim j As Integer, xa As String
            For j = 0 To xmlN.Attributes.Count - 1
                xa = xmlN.Attributes.Item(j).Name.ToString.ToLower
                If xa = "op1" Then
                    Dim cbo As DropDownList = tr.FindControl("cboop1_" & i)
                    publicCls.SetDropListValue(cbo, xmlN.Attributes.Item(j).Value.ToString, "[noText]")
                ElseIf xa = "v1" Then
                    Dim txt As TextBox = tr.FindControl("txtv1_" & i)
                    txt.Text = xmlN.Attributes.Item(j).Value.ToString
                ElseIf xa = "v2" Then
                    Dim txt As TextBox = tr.FindControl("txtv2_" & i)
                    txt.Text = xmlN.Attributes.Item(j).Value.ToString
                End If


            Next
        Next

    End Sub

    Private Sub btnQry_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnQry.ServerClick
        ' The button posts back without the validators' client script, so their checks run here:
        ' a failing one keeps the user on the conditions with its message.
        Page.Validate()
        If Not Page.IsValid Then Exit Sub
        Call newXML()


        ' A missing aepUrl becomes an empty string through CStr, leaving just the query, which
        ' resolves to the current page; a target that fails IsLocalUrl causes no redirect and the
        ' page is simply redrawn.
        Dim target As String = CStr(Me.ViewState("aepUrl")) & "?ifHasCond=1"
        If IsLocalUrl(target) Then
            Response.Redirect(target)
        End If
    End Sub

    ''' <summary>
    ''' Accepts a target only if, resolved against the current request URL, it is http or https on
    ''' the same host, compared without case. Leading // and the backslash forms are refused first,
    ''' as browsers may read them as another host; a relative target such as page.aspx?ifHasCond=1
    ''' resolves onto the current host and passes.
    ''' </summary>
    Private Function IsLocalUrl(ByVal url As String) As Boolean
        If url.StartsWith("//") OrElse url.StartsWith("/\") OrElse url.StartsWith("\") Then Return False
        Dim resolved As Uri = Nothing
        If Not Uri.TryCreate(Request.Url, url, resolved) Then Return False
        If resolved.Scheme <> Uri.UriSchemeHttp AndAlso resolved.Scheme <> Uri.UriSchemeHttps Then Return False
        Return String.Equals(resolved.Host, Request.Url.Host, StringComparison.OrdinalIgnoreCase)
    End Function


    ''' <summary>
    ''' Serialises the ticked rows into a filter element with op=and and one cond child per ticked
    ''' field, storing the markup in Session("DataCond") for setTCondValue. Each cond gets the
    ''' heading's table name and id (rtTName, rttId), one attribute per control named from its ID,
    ''' then the computed op and fixed type and itemData values.
    ''' </summary>
    Sub newXML()
        Dim xmlD As XmlDocument = New XmlDocument, xmlE As XmlElement, xmlC As XmlElement
        xmlE = xmlD.CreateElement("filter")
        xmlE.SetAttribute("op", "and")

        Dim i As Integer, tr As TableRow, strV As String, ctrl As Object, cell As TableCell, tabName As String = "", fldId As String = ""
        For i = 0 To tCond.Rows.Count - 1
            tr = tCond.Rows(i)
            If tr.Cells.Count = 1 Then
                tabName = tr.Cells(0).Text
                ' Despite its name, fldId holds the table id from the heading's tId attribute.
                fldId = tr.Cells(0).Attributes("tId")
                Continue For
            End If

            If CType(tr.FindControl("chkAlias_" & i), CheckBox).Checked = True Then
                xmlC = xmlD.CreateElement("cond")
                xmlE.AppendChild(xmlC)
                xmlC.SetAttribute("rtTName", tabName)
                xmlC.SetAttribute("rttId", fldId)

                For Each cell In tr.Cells
                    For Each ctrl In cell.Controls
                        ' Validators, images and other control types give Nothing and are skipped,
                        ' as are the hidden _a date flags.
                        Select Case ctrl.GetType().Name.ToLower
                            Case "checkbox"
                                strV = CType(ctrl, CheckBox).Text
                            Case "dropdownlist"
                                strV = CType(ctrl, DropDownList).SelectedItem().Value
                            Case "textbox"
                                If Right(CType(ctrl, TextBox).ID, 2) <> "_a" Then
                                    strV = CType(ctrl, TextBox).Text.Trim
                                Else
                                    strV = Nothing
                                End If

                            Case "label"
                                strV = CType(ctrl, Label).Text
                            Case Else
                                strV = Nothing
                        End Select

                        ' Example: txtv1_4 has its underscore at index 5, so Substring(3, 5 - 3)
                        ' gives the attribute name v1.
                        If strV Is Nothing = False Then xmlC.SetAttribute(ctrl.id.ToString.Substring(3, ctrl.id.ToString.IndexOf("_") - 3), strV)
                    Next

                Next

                Dim op As CESEnum_CompOp
                ' After the loop cell still holds the row's last cell; FindControl resolves the
                ' operator list through its naming container, and GetOp maps the displayed text to
                ' the numeric operator written as op.
                ctrl = cell.FindControl("cboop1_" & i.ToString)
                If Not ctrl Is Nothing Then op = ESVbPub.GetOp(CType(ctrl, DropDownList).SelectedItem().Text, mRm)

                Dim strOp As String = xmlC.GetAttribute("op1")
                ' Single-value comparisons (=, <>, >, >=, <, <=) on a date field copy v1 into v2,
                ' so >= with v1 set sends that date as both values; between, like and the null
                ' tests keep their own v2.
                If strOp.StartsWith("=") OrElse strOp.StartsWith(">") OrElse strOp.StartsWith("<") Then
                    ctrl = cell.FindControl("lbldataType_" & i.ToString)
                    If Not ctrl Is Nothing Then
                        If CType(ctrl, Label).Text = 3 Then
                            xmlC.SetAttribute("v2", xmlC.GetAttribute("v1"))
                        End If
                    End If
                End If

                xmlC.SetAttribute("op", CInt(op))
                xmlC.SetAttribute("type", CStr(0))
                xmlC.SetAttribute("itemData", "0")
            End If
        Next

        ' The filter element is never attached to xmlD; OuterXml serialises it on its own.
        Session("DataCond") = xmlE.OuterXml
    End Sub

End Class
