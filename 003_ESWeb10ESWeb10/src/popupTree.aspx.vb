' Builds a tree-picker popup. On first load it reads the request parameters and loads the named
' tree definition. It then rebuilds a scratch table Tree_<id> inside a transaction, filled from
' the tree's value set or from a recordset laid out by the tree style, and reads it back to turn
' key/value/parent-key rows into TreeView nodes. Nodes whose text appears in the incoming
' comma-separated value are preselected. Multi-select and leaf-only flags come from the tree and
' are kept in ViewState, so postbacks only restore them and do not rebuild anything. A startup
' script passes these flags, the fill style, the selectable count and the escaped field id to the
' client-side initTree.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.SessionState
Imports System.Collections
Imports ESCore11
Imports System.Diagnostics
Imports System.Xml
Imports zenvoRia

Partial Public Class popupTree
    Inherits ESBasePage

    ''' <summary>
    ''' Book state looked up from the session hashtable by the "k" query value; when "k" is empty it
    ''' stays unset and only thisBook.RtId is assigned, from the "rtId" query value.
    ''' </summary>
    Private thisBookData As BookData
    Private thisBook As BookProp
    Private mhBookDatas As Hashtable
    ''' <summary>
    ''' Cell array built from the "data" query value when a book key is present; getParasD hands it
    ''' to Rules.getTreeParams.
    ''' </summary>
    Private moArrv As ArrayList

    ''' <summary>
    ''' Incoming comma-separated value; AddTreeNode compares node display texts, not keys, against
    ''' its items to decide what starts selected.
    ''' </summary>
    Private msValue As String
    Private msTreeName As String

    Private msRtfId As String = ""
    Private msParas As String = ""
    Private msTaskName As String = ""

    '增加是否是多选的标志
    Private m_bIsMultiSel As Boolean = False
    '是否只允许选择叶子节点
    Private m_bIsLeafOnly As Boolean = True
    Private Const kIsMultiSel As String = "IsMultiSel"
    Private Const kIsLeafOnly As String = "IsLeafOnly"

    ''' <summary>
    ''' Set by whichever fill routine ran; zero makes Page_Load clear the text box, disable OK and
    ''' skip showTree.
    ''' </summary>
    Private m_lNodeCount As Long
    ''' <summary>
    ''' Holds the decrypted template only when a book key was given; otherwise moTpRoot stays
    ''' Nothing, which getSpecAttForPopupTree checks for.
    ''' </summary>
    Private moTpXml As New XmlDocument
    Private moTpRoot As XmlElement
    ''' <summary>
    ''' Owner document for the elements getParasD builds; nothing is ever loaded into it.
    ''' </summary>
    Private moRcXml As New XmlDocument
    ''' <summary>
    ''' Anchor row and column from the query string, used for the selectable-count arithmetic and as
    ''' x/y of the generated parameter row.
    ''' </summary>
    Private r As Long
    Private c As Long
    ''' <summary>
    ''' Cleared when the query carries no book key, which skips the cell-array and template steps.
    ''' </summary>
    Private isAddReport As Boolean = True

    ''' <summary>
    ''' Runs before Load, so the session hashtable is already cached when Page_Load resolves the
    ''' book key.
    ''' </summary>
    Protected Sub Page_Init1(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        mhBookDatas = CType(Session.Item("bookDatas"), Hashtable)

        btnOK.Value = mRm.GetString("S00098") '"确定"
    End Sub

    ''' <summary>
    ''' On first load it runs the whole pipeline: resolve the book, load the tree, fill the scratch
    ''' table, send the client settings, then build the nodes. Any failure reports through errWindow
    ''' and closes the popup.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Not mRm Is Nothing Then
            Me.Page.DataBind()
        End If
        ' Without a connection in session, the page only disables OK and reports the error; the
        ' tree is never built.
        If Session.Item("conn") Is Nothing Then
            btnOK.Disabled = True
            errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
        Else
            Try
                ' Postbacks restore only the two flags; the TreeView nodes themselves come back
                ' through the control's own view state.
                If IsPostBack Then
                    m_bIsMultiSel = ViewState.Item(kIsMultiSel)
                    m_bIsLeafOnly = ViewState.Item(kIsLeafOnly)
                Else
                    ViewState.Item("thisBookKey") = Request.QueryString("k")
                    If ViewState.Item("thisBookKey") = "" Then
                        isAddReport = False
                        thisBook.RtId = Request.QueryString("rtId")
                    Else
                        thisBookData = mhBookDatas(ViewState.Item("thisBookKey"))
                        thisBook = thisBookData.thisBook
                    End If

                    If isAddReport = True Then
                        Try
                            ' A failure while building the cell array ends the load and closes the
                            ' popup.
                            moArrv = ESWeb10.inc.mainfunc.joinClnArrvToSession(Request.QueryString("data"), Me.Page, ViewState.Item("thisBookKey"), True) '拼接单元格数组
                        Catch ex As Exception
                            errWindow.errDebug(Me, -172, ex.Message, True)
                            doCancel()
                            Exit Sub
                        End Try
                    End If
                    msTreeName = Request.QueryString("treeName")
                    msValue = Request.QueryString("value")
                    msParas = Request.QueryString("paras")
                    TextBox1.Text = msValue
                    txtOldValue.Value = msValue

                    msRtfId = Request.QueryString("id")
                    ' A missing or non-numeric r or c throws here and is handled by the outer
                    ' generic Catch, which cancels the popup.
                    r = CType(Request.QueryString("r"), Long)
                    c = CType(Request.QueryString("c"), Long)

                    Dim oTree As New ESStdTree
                    oTree.conn(thisConn.m_state)
                    ' On failure, the reported number is the tree's error number minus
                    ' vbObjectError.
                    If Not oTree.GetOne(2, msTreeName) Then
                        errWindow.errDebug(Me, oTree.errNumber - vbObjectError, oTree.errDescription, True)
                        oTree = Nothing
                        doCancel()
                        Exit Sub
                    End If
                    'create the table first
                    Dim sSql As String
                    ' One scratch table per tree id: id is the primary key, k the node key, v the
                    ' display text, fk the parent key, and flag defaults to 0.
                    sSql = "create table if not exists Tree_" & oTree.Id & " ("
                    sSql = sSql & "id int not null,"
                    sSql = sSql & "k nvarchar(50) not null,"
                    sSql = sSql & "v nvarchar(50) not null,"
                    sSql = sSql & "fk nvarchar(50) null,"
                    sSql = sSql & "flag int DEFAULT 0 not null,"
                    sSql = sSql & "primary key(id)"
                    sSql = sSql & ");"
                    thisConn.conn.Execute(sSql)
                    'delete some rows in case of some errors happent while filling the table
                    sSql = "delete from Tree_" & oTree.Id
                    thisConn.conn.Execute(sSql)
                    Dim oTabs As New ESxlTables
                    oTabs.connect(thisConn.m_state, thisConn.conn)

                    '应用报告时
                    If (ViewState.Item("thisBookKey") = "") Then
                        oTabs.GetAll(thisBook.RtId)
                    Else
                        oTabs.GetAll(thisBook.RtId, thisConn.conn)
                    End If

                    '先得到是否是分区取数
                    Dim mCellFillType As Integer = 0
                    Dim oFld As ESxlField
                    Dim oTab As ESxlTable
                    ' Stops at the first table that has the field; if none has it, oFld ends
                    ' Nothing and oTab is left at the last table visited.
                    For Each oTab In oTabs
                        oFld = oTab.Fields("F" & msRtfId)
                        If Not oFld Is Nothing Then
                            Exit For
                        End If
                    Next

                    ' A dynamic-tree field is given plain-tree standard info for msTreeName before
                    ' its separate-fill setting is read.
                    If oFld IsNot Nothing AndAlso oFld.stdType = CESEnum_StdType.g_cESStdT_DynamicTree Then
                        ESVbPub.SetFldStdInfoOnDynamic(oFld, msTreeName, CESEnum_StdType.g_cESStdT_Tree)
                    End If

                    ' mCellFillType becomes 1 only for a found field with treeSeparateFill set;
                    ' with no field it stays 0.
                    If Not oFld Is Nothing Then
                        If oFld.treeSeparateFill = True Then
                            mCellFillType = 1
                        Else
                            mCellFillType = 0
                        End If
                    End If

                    If isAddReport = True Then
                        moTpXml.LoadXml(PubWeb.Decrypt(thisBookData.TpXml, PubWeb.esSec_op.Tpxml))
                        moTpRoot = moTpXml.DocumentElement
                    End If
                    '树的操作
                    If Not TreeData2Local(oTree, oTab, oFld, oTabs) Then
                        oTree = Nothing
                        doCancel()
                        Exit Sub
                    End If
                    Dim iTSType As Integer '树的显示状态

                    ' iTSType is 1 when oTree.mia is true; the text box is read-only only when it
                    ' is 0.
                    iTSType = IIf(oTree.mia, 1, 0)

                    m_bIsMultiSel = oTree.multiSelect
                    'whether leaf only
                    m_bIsLeafOnly = oTree.leafOnly

                    ' Saved here so the postback branch at the top can restore them without
                    ' reloading the tree.
                    Me.ViewState.Item(kIsMultiSel) = m_bIsMultiSel
                    Me.ViewState.Item(kIsLeafOnly) = m_bIsLeafOnly

                    '有权限，或没密码，修改为可编辑，已在js里控制

                    TextBox1.ReadOnly = (iTSType = 0)
                    '先获取基本属性
                    Dim tabStyle As Integer = 0
                    Dim maxSelNum As Long = 0
                    ' Only separate-fill fields read fill style and selectable count from the
                    ' template; otherwise both go to the client as 0.
                    If mCellFillType = 1 Then
                        getSpecAttForPopupTree(oTree, tabStyle, maxSelNum)
                    End If

                    Dim sScript As String = ""
                    ' Booleans are lowercased into JavaScript literals and the field id goes
                    ' through JsText so it cannot end the quoted string; e.g. leaf-only, single
                    ' select, id 12 gives initTree(true,false,0,0,0,'12');.
                    sScript = "<script type='text/javascript' language='javascript'>"
                    sScript += " initTree(" + m_bIsLeafOnly.ToString.ToLower + "," + m_bIsMultiSel.ToString.ToLower
                    sScript += "," & tabStyle.ToString
                    sScript += "," & mCellFillType
                    sScript += "," & maxSelNum.ToString
                    sScript += ",'" & JsText(msRtfId.ToString) & "'"
                    sScript += ");"
                    sScript += "</script>"
                    Page.ClientScript.RegisterStartupScript(Me.GetType, "initScript", sScript)
                    ' The script is registered before this check, so the client still initialises
                    ' when the tree has no nodes.
                    If m_lNodeCount = 0 Then
                        TextBox1.Text = ""
                        btnOK.Disabled = True
                        Exit Sub
                    End If

                    showTree(oTree)
                End If

                ' Added on every request, postbacks included, so the client click handlers stay
                ' attached.
                tvTreeView.Attributes.Add("onclick", "javascript:nodeClicked(event);")
                tvTreeView.Attributes.Add("ondblclick", "javascript:nodeDblClicked(event);")
            Catch ex As System.Runtime.InteropServices.COMException
                ' COM errors report their HRESULT together with the declaring type and name of the
                ' method that threw.
                errWindow.errDebug(Me, CStr(ex.ErrorCode), ex.TargetSite.DeclaringType.FullName & "." & ex.TargetSite.Name & ": " & ex.Message, True)
                doCancel()
            Catch ex As Exception
                errWindow.errDebug(Me, -172, ex.Message, True)
                doCancel()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Fills the scratch table inside one transaction. Value-set trees (any dsType other than 1)
    ''' insert their items directly. For dsType 1 the recordset is fetched and handed to the routine
    ''' for the tree style, and an unknown style returns False. The Finally block rolls back
    ''' whenever the connection still reports an open transaction, so exceptions and the Return
    ''' False paths, which skip CommitTrans, undo partial inserts.
    ''' </summary>
    Private Function TreeData2Local(ByRef oTree As ESStdTree, _
                                    ByRef t As ESxlTable, _
                                    ByRef f As ESxlField, _
                                    ByRef oTabs As ESxlTables) As Boolean
        Dim orsData As ESCommon.IRecordset
        Try
            thisConn.conn.BeginTrans()
            If oTree.ds.dsType <> 1 Then
                TreeData2Local_valSet(oTree)
            Else
                If Not GetRsOfTree(oTree, t, f, oTabs, orsData) Then
                    Return False
                End If
                Select Case oTree.style
                    Case CESEnum_TreeStyle.g_cESTree_Simple
                        creLocalRs_0(oTree, orsData)
                    Case CESEnum_TreeStyle.g_cESTree_Complex
                        creLocalRs_1(oTree, orsData)
                    Case CESEnum_TreeStyle.g_cESTree_Cascade
                        creLocalRs_2(oTree, orsData)
                    Case Else
                        Return False
                End Select
            End If
            thisConn.conn.CommitTrans()
            Return True
        Catch ex As System.Runtime.InteropServices.COMException
            errWindow.errDebug(Me, CStr(ex.ErrorCode), ex.TargetSite.DeclaringType.FullName & "." & ex.TargetSite.Name & ": " & ex.Message, True)
            Return False
        Catch ex As Exception
            errWindow.errDebug(Me, -250, ex.Message, True)
            Return False
        Finally
            If thisConn.conn.TransactionStackCounter > 0 Then
                Call thisConn.conn.RollbackTrans()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Simple style: each row is a path of level columns, and each non-empty column becomes a node.
    ''' Its key is the concatenation of the values so far, its text is the column value, and its
    ''' parent key is the previous key. Row ("A","B","C") inserts A (fk ""), AB (fk A) and ABC (fk
    ''' AB). A row is not inserted when the key built so far equals its value exactly: ("A","A")
    ''' skips the second column, though the key still grows to AA. Repeated paths across rows are
    ''' inserted again under new ids; showTree keeps the first.
    ''' </summary>
    Private Sub creLocalRs_0(ByRef oTree As ESStdTree, _
                             ByRef oRs As ESCommon.IRecordset)
        Dim i As Integer
        Dim iNodeNum As Integer
        Dim bHasSub As Boolean = False
        Dim nodeIndex As Integer
        Do While Not oRs.EOF
            Dim k As String = ""
            Dim v As String = ""
            Dim fk As String = ""
            Dim sSql As String
            For nodeIndex = 0 To oRs.FieldCount - 1
                '现在不支持取两个字段作为显示值，因此取fkey
                If Not IsDBNull(oRs.RowFields(i, nodeIndex)) Then
                    '节点内容为空则不添加
                    If oRs.RowFields(i, nodeIndex).ToString() <> "" Then
                        If InStr("," & k & ",", "," & oRs.RowFields(i, nodeIndex) & ",") <= 0 Then
                            bHasSub = True
                        Else
                            bHasSub = False
                        End If
                        k = k & oRs.RowFields(i, nodeIndex)
                        v = oRs.RowFields(i, nodeIndex)
                        If nodeIndex = 0 Then
                            fk = ""
                        Else
                            '向上面寻求fkey
                            Dim j As Integer
                            For j = 1 To nodeIndex
                                ' Walks left to the nearest non-empty column and appends it to fk,
                                ' so across columns fk accumulates into the previous key.
                                If IIf(oRs.RowFields(i, nodeIndex - j) Is Nothing, String.Empty, oRs.RowFields(i, nodeIndex - j).ToString()) <> "" Then
                                    fk = fk & oRs.RowFields(i, nodeIndex - j)
                                    Exit For
                                End If
                            Next
                        End If
                        iNodeNum += 1
                        ' Ids come from the running insert counter plus one, so they stay unique
                        ' across rows.
                        sSql = "insert into Tree_" & oTree.Id & " " & "(id,k,v,fk) values (" & iNodeNum + 1 & ",'" & SqlText(k) & "','" & SqlText(v) & "','" & SqlText(fk) & "')"
                        If bHasSub Then
                            thisConn.conn.Execute(sSql)
                        End If
                    End If
                End If
            Next
            i += 1
            oRs.moveNext()
        Loop
        ' Receives the number of rows read, not the number of nodes inserted.
        m_lNodeCount = i
    End Sub
    ''' <summary>
    ''' Complex style: the first field is the code, and the second field, or the code itself for
    ''' one-field recordsets, is the display text. The parent is derived from oTree.codeLen segment
    ''' lengths. With codeLen "2,2,3", code "01" is a root, "0102" gets parent "01", and "0102003"
    ''' gets parent "0102". A code whose length matches no cumulative boundary keeps fk empty and so
    ''' becomes a root.
    ''' </summary>
    Private Sub creLocalRs_1(ByRef oTree As ESStdTree, _
                             ByRef oRs As ESCommon.IRecordset)
        Dim i As Integer

        Dim arrCodeLen As Object = Split(oTree.codeLen, ",")
        Dim j As Integer
        Dim iFieldCount As Integer = oRs.FieldCount

        Do While Not oRs.EOF
            Dim k As String = CStr(oRs.Fields(0)) '现在只支持整个作为key
            Dim llen As Integer = Len(k)
            Dim v As String
            Dim fk As String = ""
            If iFieldCount = 1 Then
                v = k
            Else
                v = CStr(oRs.Fields(1))
            End If
            Dim iPos As Integer = 0
            For j = 0 To UBound(arrCodeLen)
                iPos = iPos + arrCodeLen(j)

                If llen = arrCodeLen(0) Then
                    fk = ""
                    Exit For
                End If
                If llen = iPos Then
                    fk = Mid(k, 1, iPos - arrCodeLen(j))
                    Exit For
                End If
            Next

            i += 1
            Dim sSql As String = "insert into Tree_" & oTree.Id & " " _
                & "(id,k,v,fk) values (" & i & ",'" & SqlText(k) & "','" & SqlText(v) & "','" & SqlText(fk) & "')"
            thisConn.conn.Execute(sSql)
            oRs.moveNext()
        Loop
        m_lNodeCount = oRs.RowCount
    End Sub
    ''' <summary>
    ''' Cascade style: each row's fields are inserted in order into fk, k, v after id row+1. Row
    ''' ("01","0101","Apple") becomes values (1,'01','0101','Apple'), so the recordset's field count
    ''' and order must match those three columns.
    ''' </summary>
    Private Sub creLocalRs_2(ByRef oTree As ESStdTree, _
                             ByRef oRs As ESCommon.IRecordset)
        Dim j As Integer = 0
        Dim i As Integer
        For i = 0 To oRs.RowCount - 1
            ' Reuses fk as the growing comma-separated VALUES list, starting with the 1-based id.
            Dim fk As String = i + 1
            For j = 0 To oRs.FieldCount - 1
                fk = fk & ",'" & SqlText(oRs.RowFields(i, j)) & "'"
            Next
            Dim sSql As String = "insert into Tree_" & oTree.Id & " " _
                & "(id,fk,k,v) values (" & fk & ")"
            thisConn.conn.Execute(sSql)
            oRs.moveNext()
        Next
        m_lNodeCount = i
    End Sub
    ''' <summary>
    ''' Inserts each value-set item with its 1-based position as id and its key, val and fkey as k,
    ''' v, fk. An empty set inserts nothing and leaves m_lNodeCount at 0, which makes Page_Load
    ''' disable OK.
    ''' </summary>
    Private Sub TreeData2Local_valSet(ByRef oTree As ESStdTree)
        Dim oValSet As New ESStdValSet
        Dim i As Integer
        oValSet = oTree.valSet
        If oValSet.Count() = 0 Then
            oValSet = Nothing
            Exit Sub
        End If

        For i = 1 To oValSet.Count
            Dim oValItem As CESType_StdValItem
            oValItem = oValSet.Item(i)
            Dim sSql As String
            sSql = "insert into Tree_" & oTree.Id & " (id,k,v,fk)" & " values (" & i & ",'" & SqlText(oValItem.key) & "','" & SqlText(oValItem.val) & "','" & SqlText(oValItem.fkey) & "')"
            thisConn.conn.Execute(sSql)
        Next
        m_lNodeCount = oValSet.Count
        oValSet = Nothing
    End Sub

    ''' <summary>
    ''' Produces the recordset only for dsType 1. Without a field filter it runs the tree query for
    ''' the template and kk. With a filter it uses the cached filter spec, or builds one through
    ''' UpdFilterSpec when the cache is empty, and applies it through a rule agent initialised for
    ''' this book. Errors are reported and return False.
    ''' </summary>
    Private Function GetRsOfTree(ByRef oTree As ESStdTree, _
                                 ByRef t As ESxlTable, _
                                 ByRef f As ESxlField, _
                                 ByRef oTabs As ESxlTables, _
                                 ByRef oRs As ESCommon.IRecordset) As Boolean
        If oTree.ds.dsType = 1 Then
            If Len(f.stdFilter) = 0 Then
                oRs = oTree.Execute(thisBook.RtId, thisBook.kk)
                If oTree.errNumber <> 0 Then
                    errWindow.errDebug(Me, oTree.errNumber - vbObjectError, oTree.errDescription, True)
                    Return False
                End If
            Else
                Dim sTreeFilter As String
                Dim oFld As ESxlField
                sTreeFilter = f.stdFilterSpec
                If Len(sTreeFilter) = 0 Then
                    oFld = New ESxlField
                    oFld.connect(thisConn.m_state)
                    sTreeFilter = oFld.UpdFilterSpec(f.Id, f.stdFilter, thisBook.RtId, oTree)
                    If oFld.errNumber <> 0 Then
                        errWindow.errDebug(Me, oFld.errNumber - vbObjectError, oFld.errDescription, True)
                        Return False
                    End If
                End If
                Dim oRule1 As New ESRuleAgent
                oRule1.connect(thisConn.m_state, thisConn.conn)
                oRule1.initForApply(thisBook.RtId, _
                                    thisConn.m_state.userId, _
                                    thisBook.RcId, _
                                    thisBook.kk, _
                                    thisBook.wftName, _
                                    oTabs.TabsProp)
                ' Runs before ApplySimple so the parameter values are already written to the local
                ' database when the filter is applied.
                If Not String.IsNullOrEmpty(msParas) Then
                    getParasD()
                End If

                oRs = oRule1.ApplySimple(sTreeFilter)

                If oRule1.errNumber <> 0 Then
                    errWindow.errDebug(Me, oRule1.errNumber - vbObjectError, oRule1.errDescription, True)
                    Return False
                End If
            End If
        End If
        Return True
    End Function

    '获取其他的属性，分区取数，最大可选项等
    Private Sub getSpecAttForPopupTree(ByVal oTree As ESStdTree, _
                                       ByRef fillStyle As CESEnum_TabStyle, _
                                       ByRef maxSelNum As Long)
        If oTree.multiSelect = False Then
            Exit Sub
        End If
        If moTpRoot Is Nothing Then
            Exit Sub
        End If
        Dim fNode As XmlElement = moTpRoot.SelectSingleNode("ts/t/f[@i='" & msRtfId & "']")
        If fNode Is Nothing Then
            Exit Sub
        End If
        fillStyle = CType(fNode.ParentNode.Attributes.GetNamedItem("s").Value, Integer)
        If fillStyle = CESEnum_TabStyle.g_cESTS_Select Then
            If CType(fNode.GetAttribute("hm"), Double) = 0 Then
                fillStyle = CESEnum_TabStyle.g_cESTS_Interval
            Else
                fillStyle = CType(IIf(CType(fNode.GetAttribute("hm"), Double) = 1, CESEnum_TabStyle.g_cESTS_Horizontal, CESEnum_TabStyle.g_cESTS_Vertical), CESEnum_TabStyle)
            End If
        End If

        '获取当前区域的可选行数或列数
        Select Case fillStyle
            Case CESEnum_TabStyle.g_cESTS_Horizontal
                maxSelNum = CType(fNode.GetAttribute("r2") - r + 1, Long)
            Case CESEnum_TabStyle.g_cESTS_Vertical
                maxSelNum = CType(fNode.GetAttribute("c2") - c + 1, Long)
            Case Else
                maxSelNum = 0
        End Select
        fillStyle -= 1
    End Sub

    ''' <summary>
    ''' Builds a "d" document with one t per source table and r rows of f values, then writes it
    ''' into the local database for this book. Each field id in the template's tpara list is paired
    ''' by position with an item of msParas; with tpara "F1,F2" and paras "p1,p2", F1 takes
    ''' getTreeParams(p1,…). A value containing ":" after its first character is spread over rows:
    ''' "a:b:c" fills rows 1, 2 and 3 and sets rn to 3. Fields from the same table share that
    ''' table's rows.
    ''' </summary>
    Private Sub getParasD()
        Dim sArr As Object
        Dim pArr As Object
        Dim rstNode As XmlElement = moRcXml.CreateElement("d")
        Dim fNode As XmlElement = CType(moTpRoot.SelectSingleNode("ts/t/f[@i='" & msRtfId & "']"), XmlElement)
        '按组件的方式来，组件增加tpara作为接收过来的参数
        If fNode.Attributes.GetNamedItem("tpara") IsNot Nothing Then
            Dim strTpara As String = CStr(fNode.GetAttribute("tpara"))
            If strTpara.Trim <> "" Then '有tpara那就有参数
                Dim i As Integer
                sArr = Split(strTpara, ",")
                pArr = Split(msParas, ",")
                For i = 0 To UBound(sArr)
                    Dim sFid As String = sArr(i)
                    Dim c_fNode As XmlElement = CType(moTpRoot.SelectSingleNode("ts/t/f[@i='" & sFid & "']"), XmlElement)
                    Dim c_tNode As XmlElement = CType(c_fNode.ParentNode, XmlElement)
                    Dim sTid As String = c_tNode.GetAttribute("i")
                    Dim dtNode As XmlElement = CType(rstNode.SelectSingleNode("t[@i='" & sTid & "']"), XmlElement)
                    If dtNode Is Nothing Then
                        dtNode = moRcXml.CreateElement("t")
                        rstNode.AppendChild(dtNode)
                        dtNode.SetAttribute("i", sTid)
                        ' A new table node starts with one row (n=1) placed at the popup's anchor
                        ' cell r, c.
                        dtNode.SetAttribute("rn", 1)
                        dtNode.SetAttribute("rn1", 1)
                        dtNode.SetAttribute("rn2", 1)
                        Dim drNode As XmlElement = moRcXml.CreateElement("r")
                        dtNode.AppendChild(drNode)
                        drNode.SetAttribute("n", 1)
                        drNode.SetAttribute("x", r)
                        drNode.SetAttribute("y", c)
                        drNode.SetAttribute("nu", 0)
                    End If
                    Dim dataNode As XmlElement = CType(dtNode.ChildNodes(0), XmlElement)

                    Dim strValue As String
                    If IsArray(pArr) Then
                        strValue = Rules.getTreeParams(CStr(pArr(i)), moArrv, r, c)
                    Else
                        strValue = ""
                    End If

                    '需待确定逗号是分隔值还是需要的内容
                    If strValue.IndexOf(":") > 0 Then
                        Dim aValues As String() = strValue.Split(New Char() {":"c})
                        Dim k As Long
                        For k = 0 To aValues.Length - 1
                            If k > 0 Then
                                If k + 1 > dtNode.ChildNodes.Count Then
                                    dataNode = moRcXml.CreateElement("r")
                                    dtNode.AppendChild(dataNode)
                                    dataNode.SetAttribute("n", k + 1)

                                Else
                                    dataNode = CType(dtNode.ChildNodes.Item(k), XmlElement)
                                End If
                            End If
                            Dim fltNode As XmlElement = moRcXml.CreateElement("f")
                            dataNode.AppendChild(fltNode)
                            With fltNode
                                .SetAttribute("i", c_fNode.GetAttribute("i"))
                                ' A source s of -1 is written as 0; any other value is copied
                                ' unchanged.
                                .SetAttribute("s", IIf(CType(c_fNode.GetAttribute("s"), Double) = -1, 0, c_fNode.GetAttribute("s")))
                                .SetAttribute("bt", c_fNode.GetAttribute("bt"))
                                .SetAttribute("v", aValues(k))
                            End With
                        Next
                        dtNode.SetAttribute("rn", aValues.Length)
                    Else
                        Dim fltNode As XmlElement = moRcXml.CreateElement("f")
                        dataNode.AppendChild(fltNode)
                        With fltNode
                            .SetAttribute("i", c_fNode.GetAttribute("i"))
                            .SetAttribute("s", IIf(CType(c_fNode.GetAttribute("s"), Double) = -1, 0, c_fNode.GetAttribute("s")))
                            .SetAttribute("bt", c_fNode.GetAttribute("bt"))
                            .SetAttribute("v", strValue)
                        End With
                    End If
                Next
            End If
        End If
        LocalDB.RcXml2LocalDB(rstNode, _
                              thisBook.RtId, _
                              thisBook.kk, _
                              thisConn.conn, _
                              False)
    End Sub
    ''' <summary>
    ''' One scratch-table row as read back by showTree.
    ''' </summary>
    Public Structure NodeV
        Public k As String
        Public v As String
        Public fk As String
    End Structure
    ''' <summary>
    ''' Reads every scratch row; the first pass keeps the first row for each key, with nulls turned
    ''' into empty strings. The second pass builds nodes through AddTreeNode, which creates missing
    ''' parents on demand, so row order does not matter. GetRows returns a field-by-row array, hence
    ''' vRows(field, row).
    ''' </summary>
    Private Sub showTree(ByRef oTree As ESStdTree)
        Dim sSql As String = "select k,v,fk from Tree_" & oTree.Id

        Dim rsTmp As zenvoRia.cRecordset = thisConn.conn.OpenRecordset(sSql)
        If rsTmp.RecordCount = 0 Then
            Return
        End If

        Dim nodes As New Hashtable
        Dim i As Long
        Dim vRows As Object = rsTmp.GetRows
        Dim k As String
        Dim v As String
        Dim fk As String
        For i = 0 To rsTmp.RecordCount - 1

            k = vRows(0, i)
            v = vRows(1, i)
            fk = vRows(2, i)

            If k Is Nothing OrElse IsDBNull(k) Then
                k = String.Empty
            End If

            If v Is Nothing OrElse IsDBNull(v) Then
                v = String.Empty
            End If

            If fk Is Nothing OrElse IsDBNull(fk) Then
                fk = String.Empty
            End If

            If Not nodes.ContainsKey(k) Then
                Dim nd As New NodeV
                nd.k = k.ToString
                nd.v = v.ToString
                nd.fk = fk.ToString
                nodes.Add(nd.k, nd)
            End If
        Next

        ' Maps each key to the TreeNode already created for it, so AddTreeNode never builds a key
        ' twice.
        Dim treeNodes As New Hashtable

        For i = 0 To rsTmp.RecordCount - 1
            k = vRows(0, i)

            If k Is Nothing OrElse IsDBNull(k) Then
                k = String.Empty
            End If

            k = k.ToString

            AddTreeNode(CType(nodes.Item(k), NodeV), nodes, treeNodes)
        Next
    End Sub

    Private Function AddTreeNode(ByRef oNodeV As NodeV, _
                                 ByRef hNodes As Hashtable, _
                                 ByRef hTreeNodes As Hashtable) As TreeNode
        Dim oTreeNode As TreeNode
        Dim oTreeNodes As TreeNodeCollection
        If hTreeNodes.ContainsKey(oNodeV.k) Then
            Return CType(hTreeNodes.Item(oNodeV.k), TreeNode)
        Else
            If oNodeV.fk.Length = 0 Then
                'add to root
                oTreeNodes = tvTreeView.Nodes
            Else
                '要判断父节点是否存在
                If hTreeNodes.ContainsKey(oNodeV.fk) Then
                    oTreeNode = CType(hTreeNodes.Item(oNodeV.fk), TreeNode)
                Else
                    If Not hNodes.ContainsKey(oNodeV.fk) Then
                        Dim nd As New NodeV
                        nd.k = oNodeV.fk.ToString
                        nd.v = oNodeV.fk.ToString
                        nd.fk = ""
                        hNodes.Add(nd.k, nd)
                    End If

                    oTreeNode = AddTreeNode(hNodes.Item(oNodeV.fk), hNodes, hTreeNodes)
                End If

                ' Target serves as a leaf/nonleaf marker, so a parent's behaviour is switched only
                ' the first time it gains a child: expand-only under leaf-only, and no checkbox
                ' for multi-select leaf-only trees.
                If oTreeNode.Target = "leaf" Then
                    oTreeNode.Target = "nonleaf"

                    '不允许选择非叶子节点时，点击事件为展开，否则既展开也选择
                    oTreeNode.SelectAction = IIf(m_bIsLeafOnly, TreeNodeSelectAction.Expand, TreeNodeSelectAction.SelectExpand)

                    If m_bIsMultiSel AndAlso m_bIsLeafOnly Then
                        oTreeNode.ShowCheckBox = False
                    End If
                End If

                oTreeNodes = oTreeNode.ChildNodes
            End If

            'trim the enter at both start and end
            Dim v As String = oNodeV.v.Trim.Replace(vbCr, "").Replace(vbLf, "")

            Dim i As New TreeNode
            ' Matching uses the cleaned display text; with msValue "Apple,Pear", a node titled
            ' "Pear" starts selected and, in multi-select, checked.
            Dim bNodeIsSelected As Boolean = PubWeb.f_itemExists(v, msValue, ",")
            With i
                .Text = v
                .Value = oNodeV.k
                If m_bIsMultiSel Then
                    .ShowCheckBox = True
                    If bNodeIsSelected Then
                        .Checked = True
                    End If
                End If

                .Expanded = False

                If bNodeIsSelected Then
                    .Selected = True
                    ' Parents are always created and registered before their children, so every
                    ' ancestor is already present to expand.
                    ExpandParentAll(oNodeV.fk, hNodes, hTreeNodes)
                End If
                ' Every node starts as a selectable leaf; the branch above changes it when its
                ' first child arrives.
                .SelectAction = TreeNodeSelectAction.Select
                .Target = "leaf"
            End With

            oTreeNodes.Add(i)
            hTreeNodes.Add(oNodeV.k.ToString, i)
            Return i
        End If

    End Function

    ''' <summary>
    ''' Follows parent keys upward through hNodes, expanding each built ancestor, and stops at an
    ''' empty key or one not yet in hTreeNodes.
    ''' </summary>
    Public Sub ExpandParentAll(ByVal fk As String, _
                               ByRef hNodes As Hashtable, _
                               ByRef hTreeNodes As Hashtable)
        Dim sfk As String = fk
        While Not String.IsNullOrEmpty(sfk)
            If hTreeNodes.ContainsKey(sfk) Then
                hTreeNodes.Item(sfk).Expanded = True

                System.Diagnostics.Debug.Assert(hNodes.ContainsKey(sfk))

                sfk = hNodes.Item(sfk).fk
            Else
                Exit While
            End If
        End While
    End Sub
    ''' <summary>
    ''' Emits the client-side doCancel call that closes the popup; every error path ends here.
    ''' </summary>
    Public Sub doCancel()
        errWindow.innerScript(Me, "doCancel();", "JavaScript", "doCancel", False, 1)
    End Sub

    ''' <summary>
    ''' Concatenating with "" turns Nothing into an empty string; doubling quotes keeps the value
    ''' inside a SQL string literal, e.g. O'Neil becomes O''Neil.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As Object) As String
        Dim s As String = "" & value
        Return s.Replace("'", "''")
    End Function

    Private Shared Function JsText(ByVal value As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each ch As Char In value
            If Char.IsLetterOrDigit(ch) OrElse ch = " "c OrElse ch = "_"c OrElse ch = "-"c OrElse ch = "."c OrElse ch = ","c Then
                sb.Append(ch)
            Else
                sb.Append("\u").Append(Convert.ToInt32(ch).ToString("x4"))
            End If
        Next
        Return sb.ToString
    End Function

    Private Sub tvTreeView_TreeNodePopulate(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.TreeNodeEventArgs) Handles tvTreeView.TreeNodePopulate
        'No code is needed here
    End Sub
End Class
