Imports ESCore11
Imports zenvoRia
Imports ESCommon
Imports Microsoft.Web
Imports System.Xml

''' <summary>
''' Pick-list page for one report cell: fills the table Tree_&lt;tree id&gt; from the tree's value
''' set or query, shows it as a tree, and passes the selection rules to the client's initTree.
''' </summary>
Public Class Scratch
    Inherits ESBasePage


#Region " Web 窗体设计器生成的代码 "

    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents txtOldValue As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents tvTreeView As Microsoft.Web.UI.WebControls.TreeView
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnOK As System.Web.UI.WebControls.Button

    Protected Sub Page_Init1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        ' Loaded in Init so that Page_Load can look up the book by its key.
        mhBookDatas = Session("bookDatas")
        Me.btnOK.Text = mRm.GetString("S00098")
    End Sub

#End Region

    Private thisBookData As BookData
    Private thisBook As BookProp
    Private mhBookDatas As Hashtable


    Private moArrv As ArrayList
    '选择序列中的各个项目之间用“,”分隔
    Private msValue As String
    '要返回的选择序列
    Private msTreeName As String
    'TREE定义名称
    Private msRtfId As String = "" '报表单元Id
    Private msParas As String = "" '树要求参数
    Private msTaskName As String = ""

    Private bIsMultiSel As Boolean = False 'tree多选
    Private bIsLeafOnly As Boolean = True 'tree只选叶子

    ''' <summary>
    ''' Rows read from the source; when zero, Page_Load disables OK and shows no tree.
    ''' </summary>
    Private m_lNodeCount As Long

    Private moTpXml As New XmlDocument
    Private moTpRoot As XmlElement

    Private moRcXml As New XmlDocument

    Private r As Long, c As Long
    Private isAddReport As Boolean = True

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not (mRm Is Nothing) Then
            Page.DataBind()
        End If
        If Session("conn") Is Nothing Then
            errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
            Exit Sub
        End If
        Try
            If Not IsPostBack Then
                ' Stored only on the first request, so postbacks keep the book key from the first
                ' query string.
                Me.ViewState("thisBookKey") = Request.QueryString("k")
            End If
            If ViewState("thisBookKey") = "" Then
                isAddReport = False
                thisBook.RtId = Request.QueryString("rtId")
            Else
                ' thisBookData is set only on this branch; the add-report steps below read it.
                thisBookData = mhBookDatas.Item(ViewState("thisBookKey"))
                thisBook = thisBookData.thisBook
            End If

            If isAddReport = True Then
                Try
                    moArrv = inc.mainfunc.joinClnArrvToSession(Request.QueryString("data"), Me.Page, Me.ViewState("thisBookKey"), True)
                Catch e1 As Exception
                    errWindow.errDebug(Me, -172, e1.Message, True)
                    Me.doCancel()
                    Exit Sub
                End Try
            End If

            msTreeName = Request.QueryString("treeName")
            Dim svHistory As String = Request.QueryString("value")
            msValue = svHistory
            msParas = Request.QueryString("paras")
            Me.TextBox1.Text = svHistory
            Me.txtOldValue.Value = svHistory
            msRtfId = Request.QueryString("id")
            ' Converted to Long; a non-numeric value throws and is reported under code -172.
            r = Request.QueryString("r")
            c = Request.QueryString("c")

            Dim oTree As New ESStdTree
            oTree.conn(thisConn.m_state)
            If Not oTree.GetOne(2, msTreeName) Then
                errWindow.errDebug(Me, oTree.errNumber - vbObjectError, oTree.errDescription, True)
                oTree = Nothing
                doCancel()
                Exit Sub
            End If

            '2.创建节点序列表
            Dim sSql As String
            ' The table is per tree id and is created outside the transaction, so a later rollback
            ' neither drops it nor restores deleted rows.
            sSql = "create table if not exists Tree_" & oTree.Id & " ("
            sSql = sSql & "id int not null,"
            sSql = sSql & "k nvarchar(50) not null,"
            sSql = sSql & "v nvarchar(50) not null,"
            sSql = sSql & "fk nvarchar(50) null,"
            sSql = sSql & "flag int DEFAULT 0 not null,"
            sSql = sSql & "primary key(id)"
            sSql = sSql & ");"
            thisConn.conn.Execute(sSql)
            '再删除节点序列表数据
            sSql = "delete from Tree_" & oTree.Id
            thisConn.conn.Execute(sSql)

            Dim oTbs As New ESxlTables
            oTbs.connect(thisConn.m_state, thisConn.conn)
            If Me.ViewState("thisBookKey") = "" Then
                oTbs.GetAll(thisBook.RtId, Nothing, True)
            Else
                oTbs.GetAll(thisBook.RtId, thisConn.conn, True)
            End If

            '3.产生节点序列
            '查找首先输入的表和字段

            Dim tblTrigger As ESxlTable = Nothing
            Dim fldTrigger As ESxlField = Nothing
            Dim tbRowTrigger As Integer = 0
            For Each tblTrigger In oTbs
                fldTrigger = tblTrigger.Fields.Item("F" & msRtfId)
                If Not (fldTrigger Is Nothing) Then
                    Exit For
                End If
            Next

            If fldTrigger.stdType = ESCore11.CESEnum_StdType.eSTD_TABLETREE Then
                ' A table-tree field is re-labelled here as a plain tree with this tree's name.
                Call ESVbPub.SetFldStdInfoOnDynamic(fldTrigger, msTreeName, ESCore11.CESEnum_StdType.eSTD_TREE)
            End If
            If Not fldTrigger Is Nothing Then
                If fldTrigger.treeSeparateFill = True Then
                    ' 1 marks a field filled separately; only then are popup fill style and
                    ' selection limit computed.
                    tbRowTrigger = 1
                Else
                    tbRowTrigger = 0
                End If
            End If

            If Me.isAddReport = True Then
                ' moTpRoot is set only here; getParasD and getSpecAttForPopupTree both query it.
                Dim svTp As String = PubWeb.Decrypt(Me.thisBookData.TpXml, PubWeb.esSec_op.Tpxml)
                moTpXml.LoadXml(svTp)
                moTpRoot = moTpXml.DocumentElement
            End If

            '根据rs的数据来生成tree的节点序列
            If Not TreeData2Local(oTree, tblTrigger, fldTrigger, oTbs) Then
                oTree = Nothing
                doCancel()
                Exit Sub
            End If


            '如果是手工输入的Tree，文本框可填写。
            Dim lCanEdit As Integer
            ' A manually entered tree (mia) leaves the text box editable.
            lCanEdit = IIf(oTree.mia, 1, 0)
            Me.TextBox1.ReadOnly = (lCanEdit = 0)


            bIsMultiSel = oTree.multiSelect
            bIsLeafOnly = oTree.leafOnly

            Dim istatePopupTree As Integer = 0
            Dim lPopupTreeParam As Long = 0

            If tbRowTrigger = 1 Then
                Call getSpecAttForPopupTree(oTree, istatePopupTree, lPopupTreeParam)
            End If

            Dim scriptString As String = ""
            scriptString = "<script type='text/javascript' language='javascript'>"
            ' Argument order must match initTree: leafOnly, multiSelect, fill style, separate-fill
            ' flag, max selections, cell id.
            scriptString = scriptString & " initTree(" & bIsLeafOnly.ToString.ToLower & "," & bIsMultiSel.ToString.ToLower
            scriptString = scriptString & "," & istatePopupTree.ToString
            scriptString = scriptString & "," & tbRowTrigger
            scriptString = scriptString & "," & lPopupTreeParam.ToString
            ' JsText escapes the id so it cannot close the quoted script string.
            scriptString = scriptString & ",'" & JsText(msRtfId) & "'"
            scriptString = scriptString & ");"
            scriptString = scriptString & "</script>"

            ClientScript.RegisterStartupScript(Me.GetType(), "initScript", scriptString)


            ' The startup script is already registered, so the client still initialises with an
            ' empty tree.
            If m_lNodeCount = 0 Then
                TextBox1.Text = ""
                btnOK.Enabled = False
                Exit Sub
            End If

            '4.显示
            showTree(oTree)
        Catch Excep As System.Runtime.InteropServices.COMException
            ' COM errors keep their own code and method name; all other errors use -172.
            errWindow.errDebug(Me, Excep.ErrorCode, Excep.TargetSite.DeclaringType.FullName & "." & Excep.TargetSite.Name & ": " & Excep.Message, True)
            Me.doCancel()
        Catch Excep As Exception
            errWindow.errDebug(Me, -172, Excep.Message, True)
            Me.doCancel()
        End Try
    End Sub

    '处理传过来的参数，得到tree的节点序列表
    '返回值：kda
    '   源码，数据来源于SqlDatabase...
    '       kda(0)：Rst
    Private Function TreeData2Local(ByRef oTree As ESStdTree, ByRef t As ESxlTable, ByRef f As ESxlField, ByRef oTabs As ESxlTables) As Boolean
        Dim oRs As IRecordset
        Try
            ' Everything inserted into the node table is committed together; any Return False or
            ' exception before commit is rolled back in Finally.
            thisConn.conn.BeginTrans(Nothing)

            With oTree.ds
                ' dsType 1 means a query source; any other type fills from the fixed value set.
                If .dsType <> 1 Then
                    TreeData2Local_valSet(oTree)
                Else
                    If Not GetRsOfTree(oTree, t, f, oTabs, oRs) Then
                        Return False
                    End If
                    '2003.7.21增DS的第一个字段存储的是可选值，后面字段是生成sql后面语句
                    '不多加一个字段存放id编码了。

                    Select Case oTree.style
                        Case CESEnum_TreeStyle.eTreeSTY_BY_CODELENPOS
                            creLocalRs_0(oTree, oRs)
                        Case CESEnum_TreeStyle.eTreeSTY_BY_CODELEN
                            '要先取得Rs的positem作为code
                            creLocalRs_1(oTree, oRs)
                        Case CESEnum_TreeStyle.eTreeSTY_NORMAL
                            creLocalRs_2(oTree, oRs)
                        Case Else
                            ' An unknown tree style inserts nothing and is rolled back.
                            Return False
                    End Select
                End If

            End With
            thisConn.conn.CommitTrans(Nothing)
            Return True
        Catch Excep As System.Runtime.InteropServices.COMException
            errWindow.errDebug(Me, Excep.ErrorCode, Excep.TargetSite.DeclaringType.FullName & "." & Excep.TargetSite.Name & ": " & Excep.Message, True)
            Return False
        Catch e As Exception
            errWindow.errDebug(Me, -250, e.Message, True)
            Return False
        Finally
            ' A stack counter above zero means the commit was not reached.
            If Me.thisConn.conn.TransactionStackCounter > 0 Then
                Me.thisConn.conn.RollbackTrans(Nothing, False)
            End If
        End Try
    End Function

    Private Shared Function SqlText(ByVal value As Object) As String
        ' Concatenating with "" turns Nothing into an empty string; doubling quotes keeps the
        ' value inside a quoted SQL literal, e.g. a'b becomes a''b.
        Dim s As String = "" & value
        Return s.Replace("'", "''")
    End Function

    Private Shared Function JsText(ByVal value As String) As String
        Dim sb As New System.Text.StringBuilder()
        For Each ch As Char In "" & value
            If Char.IsLetterOrDigit(ch) OrElse ch = "_"c OrElse ch = "-"c OrElse ch = "."c Then
                sb.Append(ch)
            Else
                sb.Append("\u").Append(Convert.ToInt32(ch).ToString("x4"))
            End If
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Each field of a row is one tree level: k accumulates the field values, v is the field value,
    ''' and fk comes from an earlier non-empty field. For the row ("01","02"): k=01,v=01,fk="" then
    ''' k=0102,v=02,fk=01.
    ''' </summary>
    Private Sub creLocalRs_0(ByRef oTree As ESStdTree, ByRef oRs As IRecordset)
        Dim i As Integer
        Dim nId As Integer
        Dim bHasValue As Boolean = False

        While Not oRs.EOF
            Dim j As Integer, k As Integer
            Dim sSql As String
            Dim sSel As String, sK As String, sFK As String
            sSel = ""
            sSql = ""
            sK = ""
            sFK = ""

            For j = 0 To oRs.FieldCount - 1
                '如果可选值为空，则不用添加到可选范围
                If Not IsDBNull(oRs.RowFields(i, j)) Then
                    If oRs.RowFields(i, j).ToString <> "" Then
                        '有一个不为空则算有值
                        If InStr("," & sK & ",", "," & oRs.RowFields(i, j) & ",") <= 0 Then
                            ' A value is inserted only if it is not already an item of the
                            ' comma-wrapped key built so far.
                            bHasValue = True
                        Else
                            bHasValue = False
                        End If
                        sK = sK & oRs.RowFields(i, j)
                        sSel = oRs.RowFields(i, j)
                        If j = 0 Then
                            sFK = ""
                        Else
                            '原 2004.09.06 前(c1,c2)合并为一码(c14),c3为名称
                            '      2004.09.06 改后(c1,c2)合并为一码(c14),          c2为名称
                            For k = 1 To j
                                If IIf(oRs.RowFields(i, j - k) Is Nothing, String.Empty, oRs.RowFields(i, j - k).ToString) <> "" Then
                                    '20060523 允许存值不一定是倒数第一个字段，故而由upper改成上一个出现非空值的，lower，调整限定第一个为key
                                    sFK = sFK & oRs.RowFields(i, j - k)
                                    Exit For
                                End If
                            Next
                        End If

                        nId = nId + 1
                        ' Ids start at 2 here, not 1.
                        sSql = "insert into Tree_" & oTree.Id & " (id,k,v,fk) values (" & (nId + 1) & ",'" & SqlText(sK) & "','" & SqlText(sSel) & "','" & SqlText(sFK) & "')"
                        If bHasValue = True Then
                            thisConn.conn.Execute(sSql)
                        End If
                    End If
                End If
            Next j
            i = i + 1
            oRs.moveNext()
        End While

        ' Counts source rows read, not inserted nodes.
        m_lNodeCount = i
    End Sub

    ''' <summary>
    ''' Parent key is a prefix of the code, cut by the cumulative lengths in codeLen. With "2,2,2",
    ''' "01" is a root and "0102" gets parent "01".
    ''' </summary>
    Private Sub creLocalRs_1(ByRef oTree As ESStdTree, ByRef oRs As IRecordset)
        Dim i As Integer
        Dim nCode As Object
        Dim nId As Integer
        nCode = Split(oTree.codeLen, ",")
        Dim nFldCount As Integer = oRs.FieldCount

        While Not oRs.EOF
            Dim fld As String
            Dim nPos As Integer
            Dim v As String, sFK As String = ""
            Dim nLen As Integer
            fld = oRs.Fields(0)
            nLen = Len(fld)

            ' With a single field the code is also the display text.
            If nFldCount = 1 Then
                v = fld
            Else
                v = oRs.Fields(1)
            End If

            nPos = 0
            For i = 0 To UBound(nCode)
                nPos = nPos + nCode(i)
                If nLen = nCode(0) Then
                    sFK = ""
                    Exit For '第一个字段放置了根节点序列
                ElseIf nLen = nPos Then
                    sFK = Mid(fld, 1, nPos - nCode(i))
                    Exit For
                End If
            Next

            '2003.7.21增DS的第一个字段存储的是可选值，后面字段是生成sql后面语句
            '采用：字符分隔，所以分隔符不能是该字段可能的值
            nId = nId + 1

            Dim sSql As String
            sSql = "insert into Tree_" & oTree.Id & " (id,k,v,fk) values (" & nId & ",'" & SqlText(fld) & "','" & SqlText(v) & "','" & SqlText(sFK) & "')"
            thisConn.conn.Execute(sSql)
            oRs.moveNext()
        End While
        ' Count of rows in the recordset, not inserted nodes.
        m_lNodeCount = oRs.RowCount
    End Sub

    ''' <summary>
    ''' Field order must be fk, k, v; the source needs exactly three fields to match the column
    ''' list.
    ''' </summary>
    Private Sub creLocalRs_2(ByRef oTree As ESStdTree, ByRef oRs As IRecordset)
        Dim i As Integer
        Dim j As Integer
        i = 0
        While i <= oRs.RowCount - 1
            Dim sSql As String
            Dim sFld As String
            ' Ids run 1..RowCount in source order.
            sFld = i + 1
            For j = 0 To oRs.FieldCount - 1
                sFld = sFld & ",'" & SqlText(oRs.RowFields(i, j)) & "'"
            Next
            sSql = "insert into Tree_" & oTree.Id & " (id,fk,k,v) values (" & sFld & ")"
            thisConn.conn.Execute(sSql)
            oRs.moveNext()
            i = i + 1
        End While
        m_lNodeCount = i
    End Sub

    '取结构化数据，
    Private Sub TreeData2Local_valSet(ByRef oTree As ESStdTree)
        Dim i As Integer
        Dim oVS As New ESStdValSet
        oVS = oTree.valSet
        ' An empty value set inserts nothing, so the node count stays 0.
        If oVS.Count = 0 Then
            oVS = Nothing
            Exit Sub
        End If

        For i = 1 To oVS.Count
            Dim vi As CESType_StdValItem
            Dim sSql As String
            vi = oVS.Item(i)
            ' Ids follow the value-set order, starting at 1.
            sSql = "insert into Tree_" & oTree.Id & " (id,k,v,fk) values (" & i & ",'" & SqlText(vi.key) & "','" & SqlText(vi.val) & "','" & SqlText(vi.fkey) & "')"
            thisConn.conn.Execute(sSql)
        Next

        m_lNodeCount = oVS.Count
        oVS = Nothing
    End Sub

    Private Function GetRsOfTree(ByRef oTree As ESStdTree, ByRef t As ESxlTable, ByRef f As ESxlField, ByRef oTabs As ESxlTables, ByRef oRs As IRecordset) As Boolean
        Dim sFilter As String
        Dim oFld As ESxlField
        If oTree.ds.dsType <> 1 Then
            Return True
        End If

        ' Without a field filter the tree's own query runs; otherwise the field's filter
        ' expression is evaluated.
        If Len(f.stdFilter) = 0 Then
            oRs = oTree.Execute(thisBook.RtId, thisBook.kk)

            If oTree.errNumber Then
                errWindow.errDebug(Me, oTree.errNumber - vbObjectError, oTree.errDescription, True)
                Return False
            End If
        Else
            '从式子得到表达式，代入参数。
            sFilter = f.stdFilterSpec
            ' The stored filter spec is used when present; otherwise it is rebuilt from stdFilter.
            If Len(sFilter) = 0 Then
                oFld = New ESxlField
                oFld.connect(thisConn.m_state)
                sFilter = oFld.UpdFilterSpec(f.Id, f.stdFilter, thisBook.RtId, oTree, True, Nothing, Nothing)
                If oFld.errNumber Then
                    errWindow.errDebug(Me, oFld.errNumber - vbObjectError, oFld.errDescription, True)
                    Return False
                End If
            End If

            Dim opg As New ESRuleAgent
            opg.connect(thisConn.m_state, thisConn.conn)
            opg.initForApply(thisBook.RtId, thisConn.m_state.userId, thisBook.RcId, thisBook.kk, thisBook.wftName, oTabs.TabsProp, Nothing)
            If Not String.IsNullOrEmpty(msParas) Then
                ' Must run before ApplySimple so the parameter values are in the local database
                ' when the filter is evaluated.
                Call getParasD()
            End If


            oRs = opg.ApplySimple(sFilter, Nothing, Nothing, 0, 1, "", "", "", 0)

            If opg.errNumber Then
                errWindow.errDebug(Me, opg.errNumber - vbObjectError, opg.errDescription, True)
                Return False
            End If
        End If

        Return True
    End Function

    Private Sub getSpecAttForPopupTree(ByVal oTree As ESStdTree, ByRef fillStyle As ESCore11.CESEnum_TabStyle, ByRef maxSelNum As Long)
        Dim eleCurrF As XmlElement


        ' Single-select trees keep the caller's defaults of 0 and 0.
        If oTree.multiSelect = False Then
            Exit Sub
        End If
        If moTpRoot Is Nothing Then
            Exit Sub
        End If

        eleCurrF = moTpRoot.SelectSingleNode("ts/t/f[@i='" & msRtfId & "']")
        If eleCurrF Is Nothing Then
            Exit Sub
        End If


        ' The fill style comes from the parent table element's "s" attribute.
        fillStyle = eleCurrF.ParentNode.Attributes.GetNamedItem("s").Value

        If fillStyle = 4 Then
            '判断方向同选择区域大小是1个还是多个相连
            If eleCurrF.GetAttribute("hm") = 0 Then
                fillStyle = 1
            Else
                fillStyle = IIf(eleCurrF.GetAttribute("hm") = 1, 2, 3)
            End If
        End If

        Select Case fillStyle
            Case 2
                ' Rows left from the current row to the area's end, e.g. r2=10, r=7 gives 4.
                maxSelNum = eleCurrF.GetAttribute("r2") - r + 1
            Case 3
                maxSelNum = eleCurrF.GetAttribute("c2") - c + 1
            Case Else
                maxSelNum = 0
        End Select


        ' Shifted down by one for the client, e.g. style 2 is sent as 1.
        fillStyle = fillStyle - 1
    End Sub


    ''' <summary>
    ''' Builds a "d" record holding the tree's parameter fields and writes it to the local database.
    ''' The ids in "tpara" pair by position with the comma-separated msParas.
    ''' </summary>
    Private Sub getParasD()
        Dim eleRcD As XmlElement = moRcXml.CreateElement("d")
        Dim ele As XmlElement
        Dim eleR As XmlElement

        Dim eleCurrF As XmlElement
        eleCurrF = moTpRoot.SelectSingleNode("ts/t/f[@i='" & msRtfId & "']")
        If eleCurrF.Attributes.GetNamedItem("tpara") Is Nothing Then
            ' With no parameters an empty record is still written.
            GoTo skip
        End If

        Dim sTparas As String
        sTparas = eleCurrF.GetAttribute("tpara")
        If sTparas.Trim = "" Then
            GoTo skip
        End If

        Dim vTpara As Object
        Dim vPara As Object
        vTpara = Split(sTparas, ",")
        vPara = Split(msParas, ",")
        Dim j As Integer
        For j = 0 To UBound(vTpara)
            Dim t As String
            t = vTpara(j)
            Dim f As XmlElement = moTpRoot.SelectSingleNode("ts/t/f[@i='" & t & "']")
            Dim s As XmlElement = f.ParentNode

            Dim tId As String
            tId = s.GetAttribute("i")

            Dim eleT As XmlElement
            eleT = eleRcD.SelectSingleNode("t[@i='" & tId & "']")
            If eleT Is Nothing Then
                eleT = moRcXml.CreateElement("t")
                eleRcD.AppendChild(eleT)
                eleT.SetAttribute("i", tId)
                eleT.SetAttribute("rn", 1)
                eleT.SetAttribute("rn1", 1)
                eleT.SetAttribute("rn2", 1)

                eleR = moRcXml.CreateElement("r")
                eleT.AppendChild(eleR)
                eleR.SetAttribute("n", 1)
                eleR.SetAttribute("x", r)
                eleR.SetAttribute("y", c)
                eleR.SetAttribute("nu", 0)
            Else
                eleR = eleT.ChildNodes(0)
            End If

            ' Split always returns an array, so each parameter is resolved through
            ' Rules.getTreeParams.
            Dim vPs As String = If(IsArray(vPara), Rules.getTreeParams(vPara(j), moArrv, r, c), "")
            ' A value like "a:b" fills rows 1 and 2 of the table with a and b, and rn is set to 2.
            If vPs.IndexOf(":") > 0 Then
                Dim vPostV() As String
                Dim k As Long
                vPostV = vPs.Split(":")
                For k = 0 To vPostV.Length - 1
                    If k > 0 Then
                        If k + 1 > eleT.ChildNodes.Count Then
                            eleR = moRcXml.CreateElement("r")
                            eleT.AppendChild(eleR)
                            eleR.SetAttribute("n", k + 1)
                        Else
                            eleR = eleT.ChildNodes(k)
                        End If
                    End If

                    ele = moRcXml.CreateElement("f")
                    eleR.AppendChild(ele)
                    With ele
                        .SetAttribute("i", f.GetAttribute("i"))
                        ' An "s" of -1 is written as 0.
                        .SetAttribute("s", IIf(f.GetAttribute("s") = -1, 0, f.GetAttribute("s")))
                        .SetAttribute("bt", f.GetAttribute("bt"))
                        .SetAttribute("v", vPostV(k))
                    End With
                Next
                eleT.SetAttribute("rn", vPostV.Length)
            Else
                ele = moRcXml.CreateElement("f")
                eleR.AppendChild(ele)
                With ele
                    .SetAttribute("i", f.GetAttribute("i"))
                    .SetAttribute("s", IIf(f.GetAttribute("s") = -1, 0, f.GetAttribute("s")))
                    .SetAttribute("bt", f.GetAttribute("bt"))
                    .SetAttribute("v", vPs)
                End With
            End If
        Next

skip:
        ' Runs on both paths, including when the record is empty.
        Call localDB.RcXml2LocalDB(eleRcD, thisBook.RtId, thisBook.kk, thisConn.conn, False)
    End Sub

    '显示树视图控件
    Private Sub showTree(ByRef oTree As ESStdTree)
        Dim ousqlRsDs As cRecordset
        Dim sSqlDs As String

        '2003.7.21注DS的第一个字段存储的是可选值，后面字段是生成sql后面语句
        '采用：字符分隔，所以分隔符不能是该字段可能的值
        sSqlDs = "select k,v,fk from Tree_" & oTree.Id
        ousqlRsDs = thisConn.conn.OpenRecordset(sSqlDs, False)
        If ousqlRsDs.RecordCount = 0 Then
            Exit Sub
        End If
        Dim nodes As Hashtable
        nodes = New Hashtable
        Dim vRowsDs As Object
        Dim node As NodeV
        Dim vK As String
        Dim vV As String
        Dim vFK As String
        Dim lngK As Long
        vRowsDs = ousqlRsDs.GetRows(-1, 0, Nothing, False)
        For lngK = 0 To ousqlRsDs.RecordCount - 1
            vK = vRowsDs(0, lngK)
            vV = vRowsDs(1, lngK)
            vFK = vRowsDs(2, lngK)
            If vK Is Nothing OrElse IsDBNull(vK) Then
                vK = ""
            End If
            If vV Is Nothing OrElse IsDBNull(vV) Then vV = ""
            If vFK Is Nothing OrElse IsDBNull(vFK) Then vFK = ""

            ' For a duplicate k, only the first row is kept.
            If Not nodes.ContainsKey(vK) Then
                node = Nothing
                node.k = vK.ToString
                node.v = vV.ToString
                node.fk = vFK.ToString
                nodes.Add(node.k, node)
            End If
        Next

        '添加树节点
        Dim treeNodes As New Hashtable
        ' Nodes are added in table order; AddTreeNode adds any missing parent first.
        For lngK = 0 To ousqlRsDs.RecordCount - 1
            vK = vRowsDs(0, lngK)
            If vK Is Nothing OrElse IsDBNull(vK) Then vK = ""
            vK = vK.ToString

            node = nodes(vK)
            AddTreeNode(node, nodes, treeNodes)
        Next

    End Sub

    Private Function AddTreeNode(ByRef oNodeV As NodeV, ByRef hNodes As Hashtable, ByRef hTreeNodes As Hashtable) As Microsoft.Web.UI.WebControls.TreeNode
        Dim sKey As String
        Dim node As NodeV
        Dim tvTreeNodes As Microsoft.Web.UI.WebControls.TreeNodeCollection
        Dim tvTreeNode, tNode As Microsoft.Web.UI.WebControls.TreeNode

        ' Each key is added once; later calls return the existing node.
        If hTreeNodes.ContainsKey(oNodeV.k) Then
            Return hTreeNodes(oNodeV.k)
        End If

        With oNodeV
            If (.fk.Length = 0) Then
                tvTreeNodes = tvTreeView.Nodes
            Else
                If hTreeNodes.ContainsKey(.fk) Then
                    tvTreeNode = hTreeNodes(.fk)
                Else
                    ' A parent key with no row of its own gets a root node whose text is the key.
                    If Not hNodes.ContainsKey(.fk.ToString) Then
                        node = Nothing
                        node.k = .fk.ToString
                        node.v = .fk.ToString
                        node.fk = ""
                        hNodes.Add(node.k, node)
                    End If
                    tvTreeNode = AddTreeNode(hNodes.Item(.fk), hNodes, hTreeNodes)
                End If
                tvTreeNode.Type = "nonleaf"
                ' In leaf-only multi-select mode a node loses its checkbox once it gets a child.
                If bIsMultiSel And bIsLeafOnly And tvTreeNode.CheckBox Then
                    tvTreeNode.CheckBox = False
                End If
                tvTreeNodes = tvTreeNode.Nodes
            End If
            tNode = New Microsoft.Web.UI.WebControls.TreeNode()

            With tNode
                .Text = oNodeV.v
                ' Replaces the text set on the previous line.
                .Text = IIf(oNodeV.v Is Nothing, oNodeV.v, oNodeV.v.Replace(" ", "&nbsp"))
                .ID = oNodeV.k
                If bIsMultiSel Then
                    .CheckBox = True
                End If
                .Type = "leaf"
            End With

            tvTreeNodes.Add(tNode)
            sKey = oNodeV.k.ToString
            hTreeNodes.Add(sKey, tNode)

            Return tNode
        End With
    End Function

    ''' <summary>
    ''' Assigning Nothing resets all three fields to Nothing.
    ''' </summary>
    Public Structure NodeV
        Public k As String, v As String, fk As String
    End Structure

    Public Sub doCancel()
        ' Calls the client's doCancel function.
        errWindow.innerScript(Me, "doCancel();", "JavaScript", "doCancel", False, 1)
    End Sub
End Class
