Imports System.Xml
Imports ESCore11
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web

'属性过滤器设置页面
Partial Public Class Appfunc_dataFilter
    Inherits ESBasePage

    ''' <summary>
    ''' Cell order in setTabCondHead and setTabCondContent must match this enum. MarkFilter and the
    ''' duplicate check in initTabCond read cells by these positions.
    ''' </summary>
    Private Enum colHeader
        '字段栏名
        rtTName
        rtfName
        Op
        Value1
        Value2
        rttId
        rtfId
        type
        dataType
        itemData
    End Enum


    ''' <summary>
    ''' The whole table is rebuilt on every request, postbacks included. Its controls must be
    ''' recreated in the same order with the same IDs before btnOk_ServerClick runs, so that posted
    ''' values are restored into them.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.DataBind()
        Me.ViewState("tbName") = Request.QueryString("tbName")
        InitApp(CStr(Session("filter")))
    End Sub
    Private Sub InitApp(ByVal DataFilter As String)
        Dim objXmlDoc As New XmlDocument
        Dim objXmlElement, objFilterElement As XmlElement
        ' With no resolver, LoadXml does not fetch external DTDs or entities named in the session
        ' string.
        objXmlDoc.XmlResolver = Nothing
        setTabCondHead()

        ' An empty filter, which MarkFilter writes when no row qualifies, leaves only the header
        ' row before initTabCond adds the fields.
        If DataFilter <> "" Then
            '加载属性过滤条件
            objXmlDoc.LoadXml(DataFilter)
            objFilterElement = objXmlDoc.DocumentElement
            ' Saved conditions are added first. initTabCond then skips any field whose rtfId
            ' already has a row, so each field appears once.
            For Each objXmlElement In objFilterElement.ChildNodes
                setTabCondContent(objXmlElement.GetAttribute("rtTName"), _
                                  objXmlElement.GetAttribute("rtfName"), _
                                  objXmlElement.GetAttribute("op"), _
                                  objXmlElement.GetAttribute("v1"), _
                                  objXmlElement.GetAttribute("v2"), _
                                  objXmlElement.GetAttribute("rttId"), _
                                  objXmlElement.GetAttribute("rtfId"), _
                                  objXmlElement.GetAttribute("type"), _
                                  objXmlElement.GetAttribute("dataType"), _
                                  objXmlElement.GetAttribute("itemData"))
            Next

        End If

        initTabCond()
        tabCond.Attributes.Add("style", "margin-top: 20px;border:1px;border-top:1px #666 solid;border-right:1px #666 solid;border-left:1px #666 solid;")

    End Sub

    '初始化tabcond

    Private Sub initTabCond()
        Dim m_stdList As New ESCore11.ESStdList

        m_stdList.conn(thisConn.m_state)
        If (Not m_stdList.GetOne(2, Me.ViewState("tbName"))) Then
            errWindow.errDebug(Me, CStr(m_stdList.errNumber - &H80040200), m_stdList.errDescription, True)
            Exit Sub
        End If
        Dim objDs As ESCore11.CESType_StdDs
        objDs = m_stdList.ds
        Dim intn As Integer
        Dim strBaseType, strdispName, strtbName As String
        strtbName = objDs.dtName
        For intn = 1 To m_stdList.CountListFld  ' Loop over count of fields
            ' Initialize variables at start of loop.
            Dim objListFld As CESType_ListFld
            objListFld = m_stdList.ListFld(intn)
            Dim bfilter As Boolean = False
            ' Row 0 is the header, whose rtfId cell is empty.
            For j As Integer = 0 To tabCond.Rows.Count - 1
                If tabCond.Rows(j).Cells(colHeader.rtfId).Text = objListFld.FldId.ToString Then
                    bfilter = True
                    Exit For
                End If
            Next
            If bfilter Then Continue For
            strdispName = objListFld.dispName
            If objListFld.BaseType = 2 Or objListFld.BaseType = 8 Then
                strBaseType = 8
            Else
                strBaseType = 1
            End If

            ' New rows start with no operator, no values, type 0 and the field's BaseType as
            ' dataType.
            setTabCondContent(strtbName, strdispName, "", "", "", m_stdList.ds.dtId, objListFld.FldId, 0, objListFld.BaseType, "")
            objListFld = Nothing
        Next
    End Sub


    Private Sub setTabCondHead()
        Dim trhead As New TableRow
        Dim th1 As TableCell

        th1 = New TableCell
        th1.Text = mRm.GetString("S01048")
        trhead.Cells.Add(th1)

        th1 = New TableCell
        th1.Text = mRm.GetString("S01044")
        trhead.Cells.Add(th1)

        th1 = New TableCell
        th1.Text = mRm.GetString("S01045")
        trhead.Cells.Add(th1)

        th1 = New TableCell
        th1.Text = mRm.GetString("S01049")
        trhead.Cells.Add(th1)

        th1 = New TableCell
        th1.Text = mRm.GetString("S01050")
        trhead.Cells.Add(th1)

        th1 = New TableCell
        th1.Text = ""
        th1.Style.Add("display", "none")
        trhead.Cells.Add(th1)

        th1 = New TableCell
        th1.Text = ""
        th1.Style.Add("display", "none")
        trhead.Cells.Add(th1)

        th1 = New TableCell
        th1.Text = ""
        th1.Style.Add("display", "none")
        trhead.Cells.Add(th1)

        th1 = New TableCell
        th1.Text = ""
        th1.Style.Add("display", "none")
        trhead.Cells.Add(th1)

        th1 = New TableCell
        th1.Text = ""
        th1.Style.Add("display", "none")
        trhead.Cells.Add(th1)

        trhead.BackColor = System.Drawing.Color.FromName(Application.Item("thBgColor"))
        tabCond.Rows.Add(trhead)

    End Sub

    Private Sub setTabCondContent(ByVal rtTName, ByVal rtfName, ByVal op, ByVal v1, ByVal v2, ByVal rttId, ByVal rtfId, ByVal type, ByVal datatype, ByVal itemdata)
        Dim trcont As TableRow
        trcont = New TableRow
        Dim tdcont As TableCell
        Dim opdll As DropDownList
        Dim tb1 As TextBox
        Dim str1, ops As String
        tdcont = New TableCell
        opdll = New DropDownList
        tb1 = New TextBox
        tdcont.Text = rtTName
        trcont.Cells.Add(tdcont)

        tdcont = New TableCell
        tdcont.Text = rtfName
        trcont.Cells.Add(tdcont)

        tdcont = New TableCell
        opdll = New DropDownList
        opdll.ID = "opDll" & rtfId.ToString
        opdll.Page = Me ' 关键代码
        ' The "op" value saved in the XML is a 1-based position in this list. For example, 7 is
        ' between and 10 is is null. Reordering the entries changes the meaning of filters already
        ' stored in the session.
        ops = "=,<>,>,>=,<,<=,between:" & mRm.GetString("S00287") & ",like:" & mRm.GetString("S00073") _
        & ",is not null:" & mRm.GetString("S00285") & ",is null:" & mRm.GetString("S00286")
        ' This default operator applies when no saved op overrides it. A dataType of 2 starts on
        ' like, and any other on =.
        str1 = IIf(datatype = 2, "like", "=")
        publicCls.CreateDropListBydef(opdll, ops, str1)
        If op <> "" Then
            ' Saved op is 1-based, while SelectedIndex is 0-based.
            opdll.SelectedIndex = op - 1

        End If
        tdcont.Controls.Add(opdll)
        trcont.Cells.Add(tdcont)

        tdcont = New TableCell
        tb1 = New TextBox
        tb1.Text = v1
        tb1.Style.Add("width", "110px")
        tdcont.Style.Add("width", "110px")
        tdcont.Controls.Add(tb1)
        trcont.Cells.Add(tdcont)

        tdcont = New TableCell
        tb1 = New TextBox
        tb1.Text = v2
        tb1.Style.Add("width", "110px")
        tdcont.Style.Add("width", "110px")
        tdcont.Controls.Add(tb1)
        trcont.Cells.Add(tdcont)

        tdcont = New TableCell
        tdcont.Text = rttId
        tdcont.Style.Add("display", "none")
        trcont.Cells.Add(tdcont)

        tdcont = New TableCell
        tdcont.Text = rtfId
        tdcont.Style.Add("display", "none")
        trcont.Cells.Add(tdcont)


        tdcont = New TableCell
        tdcont.Text = type
        tdcont.Style.Add("display", "none")
        trcont.Cells.Add(tdcont)

        tdcont = New TableCell
        tdcont.Text = datatype
        tdcont.Style.Add("display", "none")
        trcont.Cells.Add(tdcont)

        tdcont = New TableCell
        tdcont.Text = itemdata
        tdcont.Style.Add("display", "none")
        trcont.Cells.Add(tdcont)
        tabCond.Rows.Add(trcont)
    End Sub

    Protected Sub btnOk_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.ServerClick
        Dim strfilter As String
        strfilter = MarkFilter()
        Session("filter") = strfilter
        ' The window that opened this one lists by the filter (ES.filterSet).
        errWindow.innerScript(Me, "if (window.opener && opener.ES && opener.ES.filterSet) opener.ES.filterSet(); window.close();", "JavaScript", "showMsgClientScript", True, 1)
    End Sub


    Private Function MarkFilter() As String
        Dim objFilterElement As XmlElement
        Dim objCond As XmlElement
        Dim strMarkFilter As String
        ' 第一步是定义变量:
        Dim xmlDoc As New XmlDocument
        Dim opdll As New DropDownList
        Dim i, IntRow As Long
        Dim op, op1, op2, datatype, itemData As String
        Dim strOp As String
        Dim tb1 As New TextBox
        Dim tb2 As New TextBox
        Dim ctrlIndex As Integer

        '添加筛选过滤条件节点
        objFilterElement = xmlDoc.CreateElement("filter")
        objFilterElement.SetAttribute("op", "and")

        IntRow = tabCond.Rows.Count  ' Get row count
        ' The loop starts at 1 to skip the header row.
        For i = 1 To IntRow - 1
            Dim rtTName, rtfName, rttId, rtfId, type As String
            rtTName = tabCond.Rows(i).Cells(colHeader.rtTName).Text()
            rtfName = tabCond.Rows(i).Cells(colHeader.rtfName).Text()
            rttId = tabCond.Rows(i).Cells(colHeader.rttId).Text()
            rtfId = tabCond.Rows(i).Cells(colHeader.rtfId).Text()
            type = tabCond.Rows(i).Cells(colHeader.type).Text
            datatype = tabCond.Rows(i).Cells(colHeader.dataType).Text

            itemData = tabCond.Rows(i).Cells(colHeader.itemData).Text
            opdll = CType(tabCond.Rows(i).Cells(colHeader.Op).Controls(0), DropDownList)
            ' No selection (SelectedIndex -1) gives 0, and that row is skipped below.
            ctrlIndex = opdll.SelectedIndex + 1
            tb1 = CType(tabCond.Rows(i).Cells(colHeader.Value1).Controls(0), TextBox)
            op1 = Trim(tb1.Text)
            tb2 = CType(tabCond.Rows(i).Cells(colHeader.Value2).Controls(0), TextBox)
            op2 = Trim(tb2.Text)
            ' A row is saved only when an operator is selected. Operators 9 and 10 (is not null,
            ' is null) need no value. All others need v1, and between (7) also needs v2.
            If ctrlIndex <> 0 And ((ctrlIndex = 10) Or (ctrlIndex = 9) _
                Or (ctrlIndex <> 10) And (ctrlIndex <> 9) And op1 <> "") _
                And ((ctrlIndex <> 7) Or ((ctrlIndex = 7) And (op2 <> ""))) Then
                op = opdll.Text
                '添加筛选过滤条件之子节点
                objCond = xmlDoc.CreateElement("cond")
                objFilterElement.AppendChild(objCond)
                objCond.SetAttribute("rtTName", rtTName)
                objCond.SetAttribute("rtfName", rtfName)
                objCond.SetAttribute("rttId", rttId)
                objCond.SetAttribute("rtfId", rtfId)
                objCond.SetAttribute("type", type)
                ' Operators 1 to 6 store the list text as it is. Operators 7 to 10 store a fixed
                ' keyword, whatever label the list shows.
                If ctrlIndex <= 6 Then
                    strOp = opdll.SelectedItem.Text
                ElseIf ctrlIndex = 7 Then
                    strOp = "between"
                ElseIf ctrlIndex = 8 Then
                    strOp = "like"
                ElseIf ctrlIndex = 9 Then
                    strOp = "is not null"
                ElseIf ctrlIndex = 10 Then
                    strOp = "is null"

                End If
                ' "op" is the index that InitApp reads back, and "op1" is the operator keyword.
                objCond.SetAttribute("op", ctrlIndex)
                objCond.SetAttribute("op1", strOp)
                objCond.SetAttribute("v1", op1)
                objCond.SetAttribute("v2", op2)
                objCond.SetAttribute("dataType", datatype)
                objCond.SetAttribute("itemData", itemData)
            End If
        Next
        ' Without any qualifying row the result is an empty string rather than an empty filter
        ' element.
        If objFilterElement.HasChildNodes Then
            strMarkFilter = objFilterElement.OuterXml
        Else
            strMarkFilter = ""
        End If
        Return strMarkFilter
    End Function
End Class
