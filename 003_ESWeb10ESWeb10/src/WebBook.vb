' Builds the server-side objects behind a web form for a report case: NewBook opens an existing
' case or creates a new one through the ESM engine, then loads the report template, data
' dictionary and manual rule queries once into cached fields. From these it assembles a "tp" XML
' tree of template CSS plus field definitions and applies locks, hides, CSS classes, formats, rule
' input parameters and link fields before wrapping everything in a BaseBook. dealMenu and
' GetTreeInfo are called later with the prepared BookProp and field nodes to fill the button-state
' and tree-spec hashtables. Failures end up in errNumber/errDesc rather than being thrown to the
' caller.
Imports System.Xml

Partial Public Class WebBook
    ''' <summary>
    ''' Last error code; ResetErr_ clears it at the start of NewBook, so after a Nothing return it
    ''' holds the cause.
    ''' </summary>
    Public errNumber As Integer
    Public errDesc As String

    Dim thisConn As connInfo
    Private m_oDba As ESCommon.IDBAccessor
    Private DBPub As New ESCommon.DBPub
    Private m_oEm As New ESCore11.ESM
    ''' <summary>
    ''' Template cache filled only by the first TmpInstance_ call; later calls reuse it, so one
    ''' WebBook serves one report.
    ''' </summary>
    Private m_oTmp As ESCore11.ESTmp
    ''' <summary>
    ''' Data dictionary tables of the report; filled by TmpInstance_ and reloaded by dealMenu.
    ''' MakeTpRoot_, GetLinkFlds and GetTreeInfo read it.
    ''' </summary>
    Private m_oESTabs As ESCore11.ESxlTables
    Private m_oFlds As New Scripting.Dictionary

    ''' <summary>
    ''' Manual rule queries loaded by TmpInstance_; the rule menus and GetInputParaInRules walk this
    ''' collection, so the template must be loaded first.
    ''' </summary>
    Private m_oRuleQrys As ESCore11.ESRules

    Const cstEmpty = "&nbsp;"

    Private m_oRule As New Rules

    Public WorkDir As String
    ''' <summary>
    ''' Button name to state ("hidden", "show" or "disable"), filled by dealMenu with Hashtable.Add,
    ''' so a key added twice throws.
    ''' </summary>
    Public maMenus As New Hashtable
    Public maRuleMenus As New Hashtable
    Private maSheetInfo As ArrayList

#Region "Public: 构建显示界面所需要的业务对象，返回显示界面对象"

    ''' <summary>
    ''' The local connection replaces thisConn.conn before connESM_ runs, so the engine and the DB
    ''' accessor both use it.
    ''' </summary>
    Public Sub New(ByRef conn As connInfo, ByRef localConn As zenvoRia.cConnection)
        thisConn = conn
        If Not localConn Is Nothing Then thisConn.conn = localConn
        connESM_()
    End Sub

    ''' <summary>
    ''' Rebuilds a BaseBook from session data and then loads the template cache from its BookProp,
    ''' so later template-dependent calls on this instance work.
    ''' </summary>
    Public Function loadFromSession(ByRef thisBookData As BookData) As BaseBook
        Dim thisBook As BaseBook
        thisBook = New BaseBook(thisConn, thisBookData, False)
        Me.SetThisBookPropOnTmp_(thisBook.BookProp)
        Return thisBook
    End Function

    Private Sub ResetErr_()
        Me.errNumber = 0
        Me.errDesc = ""
    End Sub

    Private Sub pushErr_(ByVal num As Integer, ByVal desc As String)
        Me.errNumber = num
        Me.errDesc = desc
    End Sub

    ''' <summary>
    ''' The ESM connection is needed by CaseOpen/caseNew in NewBook; m_oDba serves
    ''' case_FillPropFromLocal_.
    ''' </summary>
    Private Sub connESM_()
        m_oEm.connect(thisConn.m_state, thisConn.conn, 1)
        m_oDba = CType(DBPub.CreateDBA_Local(thisConn.conn), ESCommon.IDBAccessor)
    End Sub

    ''' <summary>
    ''' 新建案件
    ''' </summary>
    ''' <param name="thisBook">业务表单中的案件信息，初始caseId为空</param>
    ''' <param name="userId">当前登录用户id</param>
    ''' <param name="lastRepref">上一个案件所属报表</param>
    ''' <param name="lastKK">上一个案件主码</param>
    ''' <param name="TransPara">传递过来的参数,可转换后直接赋值到案件中字段</param>
    Public Function NewBook(ByRef thisBook As BookProp, _
                            Optional ByVal userId As Integer = 0, _
                            Optional ByVal lastRepref As String = "", _
                            Optional ByVal lastKK As String = "", _
                            Optional ByVal TransPara As Hashtable = Nothing) As BaseBook
        Dim IsWiCase As Boolean
        Dim oCurBook As BaseBook = Nothing
        Dim sChangedFlds, sHideFlds, sLockFlds As String
        Dim sTmp As String
        Dim bNoClearDetail As Boolean
        Dim bDocCreated As Boolean
        Dim TpRoot As XmlElement, RcRoot As XmlElement
        Dim printProp As String
        Dim inputsRoot As XmlElement

        ' Clears any earlier error so a Nothing result can be read together with a fresh
        ' errNumber.
        ResetErr_()

        Try
            sTmp = ""
            sLockFlds = ""
            sHideFlds = ""
            sChangedFlds = ""

            ' A work item id or record id means an existing case is opened; with neither, a new
            ' case is created for RtId.
            If thisBook.WiId <> "" Or thisBook.RcId <> "" Then
                ' IsWiCase holds the negated engine result, so it is True when CaseOpen failed and
                ' the engine's error is copied out.
                IsWiCase = Not m_oEm.CaseOpen(thisBook.RcId, thisBook.WiId, thisBook.IsReadOnly, _
                    sTmp, thisBook.RtId, sTmp, bDocCreated, _
                    thisBook.kk, thisBook.wftId, thisBook.wftName, thisBook.piId, _
                    sLockFlds, sHideFlds, sChangedFlds, thisBook.WiIsTempSaved, _
                    thisBook.isFirst, thisBook.bLogoutAfterCommit, _
                    thisBook.bSaveRetData, thisBook.bWiIsReadOnly, _
                    thisBook.IsNotice Or thisBook.IsLink, False)
                If IsWiCase Then
                    pushErr_(m_oEm.errNumber, m_oEm.errDescription)
                    Return oCurBook
                End If
            Else
                IsWiCase = Not m_oEm.caseNew(thisBook.RtId, sTmp, _
                    thisBook.RcId, thisBook.WiId, thisBook.piId, thisBook.wftId, _
                    thisBook.wftName, thisBook.kk, sLockFlds, sHideFlds, sChangedFlds, False, Nothing, userId, _
                    thisBook.bLogoutAfterCommit, "")
                If IsWiCase Then
                    pushErr_(m_oEm.errNumber, m_oEm.errDescription)
                    Return oCurBook
                End If
                ' Only the create path marks the case new; ProcTransData_, GetWiTaskInfo_ and the
                ' BaseBook flag below depend on this.
                thisBook.IsNew = True
            End If

            ' Loads the template cache (first call only) and copies the name, number, version and
            ' flags onto thisBook before anything reads m_oTmp.
            SetThisBookPropOnTmp_(thisBook)

            '2, filling it
            If m_oTmp.Prop.makeWeb = 0 Then
                pushErr_(-190, Global.ESWeb10.Resources.res.S00641)
                Return oCurBook
            End If

            ' Default save caption; GetWiTaskInfo_ may replace it with the task's own caption.
            thisBook.BtnSaveCaption = Global.ESWeb10.Resources.res.S00402

            GetWiTaskInfo_(thisBook)

            bNoClearDetail = False
            ProcTransData_(thisBook, sChangedFlds, lastRepref, lastKK, bNoClearDetail, TransPara)

            Dim TpRoot_old As XmlElement = Nothing
            ' MakeTpRoot_ needs m_oESTabs, which SetThisBookPropOnTmp_ has loaded above.
            MakeTpRoot_(TpRoot_old, thisBook)

            RcRoot = Nothing
            TpRoot = TpRoot_old
            ' For an invisible book, rule strings, printProp and inputsRoot stay unset and
            ' ProcView_ is skipped.
            If thisBook.Visible Then
                If Not thisBook.IsReadOnly Then '正常填写
                    ' Rule strings are only gathered for editable cases; read-only cases get no
                    ' manual or menu rules.
                    GetRulesManul_(thisBook.RulesManul)
                    GetRulesMenu_(thisBook.RulesMenu)
                End If

                ProcView_(thisBook, TpRoot, printProp, inputsRoot, bNoClearDetail, sLockFlds, sHideFlds)
            End If

            '' 填写控件frame取消了。即所有表单都是普通表单了（还有一个客户化的暂时不用考虑）
            oCurBook = New BaseBook(TpRoot, thisBook, thisConn, printProp, inputsRoot, Not thisBook.IsNew OrElse bNoClearDetail, sChangedFlds)
            If Not oCurBook Is Nothing Then
                oCurBook.moTpRootOld = TpRoot_old ' 兼容处理，暂时TpRoot_old还有很多地方要用
            End If
        Catch ex As System.Runtime.InteropServices.COMException
            Me.pushErr_(ex.ErrorCode, ex.TargetSite.DeclaringType.FullName & "." & ex.TargetSite.Name & ": " & ex.Message)
            Return oCurBook
        Catch ex As Exception
            ' Any other exception is reported as -201 with its message; oCurBook is Nothing unless
            ' the failure came after construction.
            pushErr_(-201, ex.Message)
            Return oCurBook
        End Try
        Return oCurBook
    End Function

    ''' <summary>
    ''' Public entry that loads the template cache first, because MakeTpRoot_ reads m_oTmp and
    ''' m_oESTabs.
    ''' </summary>
    Public Sub MakeTpRoot(ByRef TpRoot As XmlElement, ByVal thisBook As BookProp)
        Call SetThisBookPropOnTmp_(thisBook)
        MakeTpRoot_(TpRoot, thisBook)
    End Sub

#End Region
    '根据规则表中的用户手工运行规则，获取规则qry的ruleId,ruleName
    Private Sub GetRulesManul_(ByRef RulesManul As String)
        Dim sList1 As String, sList2 As String
        ' With no rule queries there is nothing to list and RulesManul keeps its incoming value.
        If m_oRuleQrys.Count() = 0 Then '2006.2.11 测试过程中在表单模板管理中使用，此处返回的rules可能为nothing
            Exit Sub
        End If
        sList1 = ""
        sList2 = ""
        ' Rules.GetQryRules fills sList1 and sList2 from the AppManual rules; the result is
        ' "ids|names".
        Call Rules.GetQryRules(m_oRuleQrys, sList1, ESCore11.CESEnum_ExcelRuleType.AppManual, sList2)
        ' Both lists must be non-empty, otherwise RulesManul is left unchanged.
        If sList1.Length = 0 OrElse sList2.Length = 0 Then
            Exit Sub
        End If
        RulesManul = sList1 + "|" + sList2
    End Sub
    '根据规则表中的用户手工运行规则，获取规则qry的ruleId,ruleName
    Private Sub GetRulesMenu_(ByRef RulesMenu As String)
        Dim i As Integer
        Dim sList1 As String, sList2 As String
        If m_oRuleQrys.Count() = 0 Then '2006.2.11 测试过程中在表单模板管理中使用，此处返回的rules可能为nothing
            Exit Sub
        End If
        sList1 = ""
        sList2 = ""
        ' The collection is 1-based; a rule qualifies when its op list contains the AppManual type
        ' and appMenu is set.
        For i = 1 To m_oRuleQrys.Count()
            If f_itemExists(ESCore11.CESEnum_ExcelRuleType.AppManual, m_oRuleQrys.Item(i).op, ",") Then
                If CType(m_oRuleQrys.Item(i), ESCore11.cRuleQry).appMenu Then
                    ' Ids and names are appended in the same order, so position n in each list
                    ' refers to the same rule.
                    Call f_appItemToList(m_oRuleQrys.Item(i).RuleId, sList1, ",")
                    Call f_appItemToList(m_oRuleQrys.Item(i).RuleName, sList2, ",")
                End If
            End If
        Next
        If sList1.Length = 0 OrElse sList2.Length = 0 Then
            Exit Sub
        End If
        ' For qualifying rules whose lists build to "3,5" and "A,B", RulesMenu becomes "3,5|A,B".
        RulesMenu = sList1 + "|" + sList2

    End Sub

    Private Sub SetThisBookPropOnTmp_(ByRef thisBook As BookProp)
        TmpInstance_(thisBook)
        thisBook.RtName = m_oTmp.rtName
        thisBook.RtNo = m_oTmp.RtNo
        thisBook.version = m_oTmp.version
        ' File name is RtId and version joined by a dot, e.g. RtId "12" with version 3 gives
        ' "12.3".
        thisBook.fn = thisBook.RtId & "." & thisBook.version
        thisBook.QryOnly = m_oTmp.qryOnly
        ' Any non-zero LockFormula template property counts as locked.
        thisBook.LockFormula = (m_oTmp.Prop.LockFormula <> 0)
    End Sub

    Private Sub ProcTransData_(ByVal thisBook As BookProp, ByRef sChangedFlds As String, ByVal lastRepref As String, ByVal lastKK As String, ByRef bNoClearDetail As Boolean, ByVal TransPara As Hashtable)
        '3 对新建案件, 判断是否可以从上一案件继承信息（在之前FillView中处理
        If Not thisBook.IsLink And thisBook.IsNew Then
            If Not lastRepref Is Nothing AndAlso Not lastKK Is Nothing AndAlso lastRepref = thisBook.RtId AndAlso lastKK.Length > 0 Then
                noClear(lastKK, thisBook.kk, bNoClearDetail, sChangedFlds)
            End If
        End If

        '0 检查转换数据
        If thisBook.hasTransData AndAlso Not TransPara Is Nothing Then
            TransData(TransPara, sChangedFlds, thisBook.kk)
        End If

    End Sub

    Private Sub GetWiTaskInfo_(ByRef thisBook As BookProp)
        Dim oTask As ESCore11.ESwfTask
        ' Task settings only matter for an editable work item; other cases keep the BookProp
        ' defaults.
        If thisBook.WiId <> "" And Not thisBook.IsReadOnly Then
            oTask = New ESCore11.ESwfTask
            oTask.connect(thisConn.m_state)
            ' wftId is converted to Integer for the lookup; a missing task raises the engine error
            ' into NewBook's catch.
            If Not oTask.GetOne(CType(thisBook.wftId, Integer), Nothing, True) Then
                Err.Raise(oTask.errNumber, , oTask.errDescription)
            End If

            ' Temporary saving is offered for every co-work manner except cstCoOne.
            If oTask.flag <> ESCore11.CESEnum_wftaskCoManner.cstCoOne Then
                thisBook.CanSaveTempWi = True
            End If

            '是否可以临时保存1.7
            If oTask.noTempSave Then
                thisBook.NoTempSave = True
            End If

            '判断是否是已经提交过的案件,是否允许撤回
            If Not thisBook.IsNew And oTask.canReturn And thisBook.isFirst <> 2 Then
                thisBook.CanUntreadWi = True
            End If
            '区分是新建第一案件(但是并没有提交),还是提交后之后的案件
            If Not thisBook.IsNew Then   '若不是新建案件  
                ' An opened case counts as a new work item until it has been temporarily saved.
                thisBook.IsNewWi = Not thisBook.WiIsTempSaved
            End If

            '替换文字
            If oTask.saveCaption.Length > 0 Then
                thisBook.BtnSaveCaption = oTask.saveCaption
            End If

            ReleaseComObject(oTask)
        End If
    End Sub

    ''' <summary>
    ''' Loads template, properties, data dictionary and manual rule queries on the first call only;
    ''' each failure raises the component's own error.
    ''' </summary>
    Private Function TmpInstance_(ByVal thisBook As BookProp) As ESCore11.ESTmp
        If m_oTmp Is Nothing Then
            m_oTmp = New ESCore11.ESTmp
            If Not m_oTmp.GetOne_Local(thisBook.RtId, thisConn.conn) Then Err.Raise(m_oTmp.errNumber, , m_oTmp.errDescription)
            If Not m_oTmp.GetProp_Local(thisConn.conn, thisBook.RtId) Then Err.Raise(m_oTmp.errNumber, , m_oTmp.errDescription)

            '3, 数据字典
            m_oESTabs = New ESCore11.ESxlTables
            m_oESTabs.connect(thisConn.m_state, thisConn.conn)
            If Not m_oESTabs.GetAll(thisBook.RtId, thisConn.conn, True) Then Err.Raise(m_oESTabs.errNumber, , m_oESTabs.errDescription)

            '4, rules
            m_oRuleQrys = New ESCore11.ESRules
            m_oRuleQrys.conn(thisConn.m_state)
            Dim filterRule As New ESCore11.CESType_FilterRule
            filterRule.rtIds = thisBook.RtId
            filterRule.RuleType = ESCore11.CESEnum_ExcelRuleType.AppManual
            ' The rule filter is narrowed to the workflow task only when wftId is positive;
            ' otherwise all manual rules of the report are loaded.
            If (thisBook.wftId > 0) Then
                filterRule.wftId = thisBook.wftId
            End If
            m_oRuleQrys.setFilter(filterRule)
            If Not m_oRuleQrys.GetAllRuleQrys(thisConn.conn) Then Err.Raise(m_oRuleQrys.errNumber, , m_oRuleQrys.errDescription)
        End If
        Return m_oTmp
    End Function

    ''' <summary>
    ''' Builds a "tp" element holding the template CSS root and the generated field XML; ProcView_
    ''' later looks for "ts" and "WebContent" beneath it.
    ''' </summary>
    Private Sub MakeTpRoot_(ByRef TpRoot As XmlElement, ByVal thisBook As BookProp)
        Dim thisTmp As New ESCore11.ESTmp
        Dim RootNode As XmlElement
        Dim TpXmlDoc As XmlDocument
        thisTmp.conn(thisConn.m_state, Nothing)
        Dim sCSSXml As String = thisTmp.GetCss(thisBook.RtId)
        ' A report whose format was never saved has no CSS and raises -1.
        If Len(sCSSXml) = 0 Then
            Err.Raise(-1, , "模板格式未保存过。")
        End If
        TpXmlDoc = New XmlDocument
        TpXmlDoc.LoadXml(sCSSXml)
        RootNode = TpXmlDoc.DocumentElement

        TpRoot = TpXmlDoc.CreateElement("tp")
        TpRoot.AppendChild(RootNode)
        ' Prompt attributes are only set when the template cache exists, which MakeTpRoot and
        ' NewBook ensure before calling.
        If Not m_oTmp Is Nothing Then
            TpRoot.SetAttribute("popprint", m_oTmp.Prop.PromptPrint)
            TpRoot.SetAttribute("popNext", m_oTmp.Prop.PromptNext)
        End If

        '将该报表的所有表上的字段置于节点trs下。
        Dim f_listNeedInitial As String = ""
        ' The fill properties and the list of fields needing initial values feed GenerateXML,
        ' which produces the table/field nodes.
        Dim sXml As String = case_FillPropFromLocal_(thisBook.RtId, f_listNeedInitial)
        Dim s As String = m_oESTabs.GenerateXML(True, thisBook.wftId, sXml, thisBook.RtId, f_listNeedInitial).xml
        TpXmlDoc.LoadXml(s)
        Dim CoNode As XmlElement = TpXmlDoc.DocumentElement
        TpRoot.AppendChild(CoNode)

        '3.5, 是窗口时，改变一些字段的格式和得到检索条件
        If thisBook.Visible Then
            Dim nodesTs As XmlNodeList
            Dim node As XmlElement
            ' Only field nodes with a non-empty style code are converted; each std type is mapped
            ' to a web cell style with textbox editing.
            nodesTs = CoNode.SelectNodes("t/f[@s!='']")
            If nodesTs.Count > 0 Then
                '普通样式下转换成web样式
                For Each node In nodesTs
                    node.SetAttribute("s", ExcelView.stdType2TdStyle(CInt(node.GetAttribute("s")), editStyle.textbox))
                Next
            End If
            GetTreeParas(CoNode, thisBook.RtId)
        End If
    End Sub

    ''' <summary>
    ''' Reads the Rt_FillProp row for rtId; with no row it returns "" and leaves
    ''' fldIdsHasAutoIdBeforeSave unchanged.
    ''' </summary>
    Private Function case_FillPropFromLocal_(ByVal rtId As String, ByRef fldIdsHasAutoIdBeforeSave As String) As String
        Dim oCOls(1) As ESCommon.CESType_dbCol, oRs As ESCommon.IRecordset
        Dim sRetXml As String = ""
        With DBPub
            .SetDbCol(oCOls(1), rtId, "rtId", CType(1, ESCommon.CESEnum_DataType), False, "=", False, False)
        End With

        oRs = m_oDba.SelectTable("Rt_FillProp", "*", oCOls, Nothing, "", "", 0, 0, False)
        If Not oRs.EOF Then
            sRetXml = oRs.Fields(1) 'c1
            '空白版面预留特殊字段处理(执行前)，不然执行后的特殊字段值丢失
            fldIdsHasAutoIdBeforeSave = oRs.Fields(4) 'c4
        End If
        Return sRetXml
    End Function


    ''' <summary>
    ''' Collects field ids from the spec's field-type params and its rtts/t/f nodes and stores them
    ''' as the node's tpara attribute, which GetTreeInfo_1 turns into coordinates.
    ''' </summary>
    Private Sub SetFNodeTPara(ByVal sSpec As String, ByVal oFNode As XmlElement)
        Dim oDoc As XmlDocument = New XmlDocument
        Dim sTPara As String = ""
        oDoc.LoadXml(sSpec)
        Dim oRoot As XmlElement = oDoc.DocumentElement
        Dim oParams As XmlElement = oRoot.SelectSingleNode("params")
        If Not oParams Is Nothing Then
            ' Only params whose paramsymbol equals the field parameter type are taken; other
            ' parameter kinds are ignored.
            Dim nodes As XmlNodeList = oParams.SelectNodes("*[@paramsymbol=" & ESCore11.CESEnum_RuleParamType.cstRuleParam_Field & "]")
            For Each oP As XmlElement In nodes
                f_appItemToList(GetRtfIdInPara_(oP.GetAttribute("paramname")), sTPara, ",")
            Next

        End If
        Dim rtts As XmlNodeList = oRoot.SelectNodes("rtts/t/f")
        If rtts.Count > 0 Then
            For Each oP As XmlElement In rtts
                f_appItemToList(oP.GetAttribute("id"), sTPara, ",")
            Next
        End If
        ' The attribute is written only when at least one id was found, so an existing tpara
        ' survives an empty spec.
        If sTPara.Length > 0 Then
            oFNode.SetAttribute("tpara", sTPara)
        End If
    End Sub

    ''' <summary>
    ''' Strips an optional bracket pair and a leading "F": "&lt;F12&gt;" becomes "F12" and then
    ''' "12"; "7" stays "7".
    ''' </summary>
    Private Function GetRtfIdInPara_(ByVal s As String) As String
        If s.StartsWith("<") Then
            s = s.Substring(1, s.Length - 2)
        End If
        If s.StartsWith("F") Then
            s = s.Substring(1)
        End If
        Return s
    End Function

#Region "构建RcRoot"
    ''' <summary>
    ''' Builds an "rc" element in a fresh document with a "d" child for ops, followed by link and
    ''' picture parts for case kk.
    ''' </summary>
    Private Sub MakeRcRoot_(ByRef RcRoot As XmlElement, ByVal kk As String)
        Dim dNode As XmlElement
        Dim doc As New XmlDocument

        RcRoot = doc.CreateElement("rc")
        '1
        dNode = NewNode(RcRoot, "d")
        MakeRcRoot_ops(dNode, kk)
        '2
        MakeRcRoot_links(RcRoot, kk)
        '3
        MakeRcRoot_pics(RcRoot, kk)
    End Sub

    ''' <summary>
    ''' atts alternates attribute name and value; NewNode(p, "x", "a", 1, "b", 2) creates &lt;x
    ''' a="1" b="2"/&gt; under p.
    ''' </summary>
    Private Function NewNode(ByRef PNode As XmlElement, _
                             ByVal tag As String, _
                             ByVal ParamArray atts() As Object) As XmlElement
        Dim NewEle As XmlElement, i As Integer, j As Integer
        Dim xDoc As XmlDocument
        '1 new
        xDoc = PNode.OwnerDocument
        NewEle = xDoc.CreateElement(tag)
        PNode.AppendChild(NewEle)

        '2 set attributes
        i = atts.GetLength(0)
        If i = 0 Then
            Return NewEle
        End If

        i = i / 2
        With NewEle
            For j = 0 To i - 1
                .SetAttribute(atts(j * 2), atts(j * 2 + 1))
            Next
        End With

        Return NewEle
    End Function

#End Region

    ''' <summary>
    ''' 从模板数据集合中加载显示界面所需数据，该业务方法处理Aspx上显示控件能够识别的数据结构化数据，并将其作为处理的结果传输给显示界面。
    ''' </summary>
    ''' <param name="thisBook">案件属性(如是否只读、案件状态等)</param>
    ''' <param name="tpRoot">模板界面展示所需要的全部数据</param>
    ''' <param name="printProp">模板属性</param>
    ''' <param name="inputsRoot">模板规则涉及到的全部输入参数</param>
    ''' <param name="sLockFlds">强行锁定字段的标识串</param>
    ''' <param name="sHideFlds">强行隐藏字段的标识串</param>
    Public Sub ProcView_(ByRef thisBook As BookProp, ByRef tpRoot As XmlElement, ByRef printProp As String, ByRef inputsRoot As XmlElement, _
                  ByVal bNoClearDetail As Boolean, ByVal sLockFlds As String, ByVal sHideFlds As String)

        Dim TsNode As XmlElement, bRsHaveData As Boolean
        Dim bkNode As XmlElement, ChartsNode As XmlElement

        Dim css As XmlElement


        Dim oACMgr As New ESCore11.ESACMgr
        oACMgr.connect(thisConn.m_state, Nothing)
        ' The ACL check fills bRsHaveData and canPrintCase; a failed check raises into NewBook's
        ' catch.
        If Not oACMgr.UserTmpAcl(thisConn.m_state.userId, thisBook.RtId, bRsHaveData, thisBook.canPrintCase, False) Then Err.Raise(oACMgr.errNumber, , oACMgr.errDescription)
        ' Print properties are loaded only when the user may print, otherwise printProp is left as
        ' passed.
        If thisBook.canPrintCase Then
            Dim oSheetPrint As New ESCore11.ESSheetProps
            oSheetPrint.conn(thisConn.m_state)
            oSheetPrint.init(thisBook.RtId, CType(ESCore11.CESEnum_PrintType.EXP_RT, Short))
            oSheetPrint.Load()
            If Not oSheetPrint.Prop Is Nothing Then
                printProp = oSheetPrint.Prop.xml
            End If
            oSheetPrint = Nothing
        End If

        TsNode = tpRoot.SelectSingleNode("ts")
        ' Locks and hides are applied first so the style changes below act on the same field
        ' nodes.
        Call case_setArea(TsNode, sLockFlds, sHideFlds, thisBook.IsReadOnly)

        css = tpRoot.SelectSingleNode("WebContent/css")
        If Not css Is Nothing Then
            Call setFldCss(TsNode, css)
        End If

        ChartsNode = tpRoot.SelectSingleNode("WebContent/charts")
        bkNode = tpRoot.SelectSingleNode("WebContent/bk")
        If Not ChartsNode Is Nothing Then
            Call setSheetToNo(ChartsNode, bkNode)
        End If

        ' Number/date formats only matter for editing, so read-only cases skip them.
        If Not thisBook.IsReadOnly Then
            Dim stsRoot As XmlElement
            stsRoot = tpRoot.SelectSingleNode("WebContent/sts")
            Call setFldFormat(stsRoot, TsNode)
        End If

        '所有规则用到的输入参数
        Me.GetInputParaInRules(inputsRoot)
        ' LinkFlds is recomputed from the data dictionary on each call.
        thisBook.LinkFlds = Me.GetLinkFlds()
    End Sub

    Private Function GetLinkFlds() As String
        Dim tab As ESCore11.ESxlTable, fldLink As ESCore11.ESxlField
        Dim str As String

        str = ""
        ' Tables and fields are 1-based; ids of fields with any link type other than enuLToNothing
        ' are collected.
        For i As Integer = 1 To Me.m_oESTabs.Count
            tab = m_oESTabs.Item(i)
            For j As Integer = 1 To tab.Fields.Count
                fldLink = CType(tab.Fields.Item(j), ESCore11.ESxlField)
                If fldLink.linkType <> ESCore11.Enum_LinkType.enuLToNothing Then
                    Call inc.pubfunc.f_appItemToList(fldLink.Id, str, ",", False)
                End If
            Next

        Next
        Return str
    End Function


    ' 设置字段的锁定属性
    Private Sub case_setArea(ByRef tsNode As XmlElement, ByVal sLockFlds As String, ByVal sHiddenFlds As String, ByVal isReadOnly As Boolean)
        Dim oNodes As XmlNodeList, o1 As XmlElement
        Dim arrList As Array, sHideFldToNo As String = ","

        ' Lock ids are comma-separated; wrapping both sides in commas makes "1" match ",1," but
        ' not ",12,". Read-only cases skip locking.
        If Not isReadOnly AndAlso (Not sLockFlds Is Nothing AndAlso sLockFlds.Length > 0) Then
            oNodes = tsNode.SelectNodes("t/f[contains('," & sLockFlds & ",',concat(',',@i,','))]")
            For Each o1 In oNodes
                o1.SetAttribute("s", ESCore11.CESEnum_tdStyle.readonly)
            Next
        End If
        If Not sHiddenFlds Is Nothing AndAlso sHiddenFlds.Length > 0 Then
            ' Hidden entries are ";"-separated and the id is the part after the first ":":
            ' "a:5;b:7" yields ",5,7,". An entry with no colon is used whole.
            arrList = sHiddenFlds.Split(";"c)
            If arrList.Length > 0 Then
                For i As Integer = 0 To arrList.Length - 1
                    If CStr(arrList(i)).Length > 0 Then
                        sHideFldToNo = sHideFldToNo & (CStr(arrList(i))).Substring(CStr(arrList(i)).IndexOf(":") + 1) & ","
                    End If
                Next
            End If

            ' Hiding runs after locking, so a field in both lists ends up hidden.
            oNodes = tsNode.SelectNodes("t/f[contains('" & sHideFldToNo & "',concat(',',@i,','))]")
            For Each o1 In oNodes
                o1.SetAttribute("s", ESCore11.CESEnum_tdStyle.hidden)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Each css "xl" entry with a field list stamps its id on those fields; &lt;xl id="c2"
    ''' flds="3,8"&gt; gives fields 3 and 8 xl="c2", and a later entry wins for a repeated id.
    ''' </summary>
    Private Sub setFldCss(ByRef tsNode As XmlElement, ByRef cssNode As XmlElement)
        Dim ids() As String, i As Integer, c As Integer, tNode As XmlElement
        Dim oNodes As XmlNodeList
        Dim fldsCss As String
        Dim xl As String

        '1, initialize css style
        If cssNode Is Nothing Then Exit Sub

        '2, set field style
        xl = ""
        oNodes = cssNode.SelectNodes("xl[@flds!='']")
        For Each oXl As XmlElement In oNodes
            xl = oXl.Attributes("id").Value
            fldsCss = oXl.GetAttribute("flds")
            ids = fldsCss.Split(",")
            c = UBound(ids)
            For i = 0 To c
                ' Ids with no matching field node are skipped.
                tNode = tsNode.SelectSingleNode("t/f[@i='" & ids(i) & "']")
                If Not tNode Is Nothing Then
                    tNode.SetAttribute("xl", xl)
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Same pattern as setFldCss but for format entries, setting the "st" attribute on the listed
    ''' fields.
    ''' </summary>
    Private Sub setFldFormat(ByRef stsRoot As XmlElement, ByRef tsNode As XmlElement)
        Dim ids As Object, i As Integer
        Dim tNode As XmlElement
        Dim oNodes As XmlNodeList
        Dim oSt As XmlElement
        Dim fldsSt As String, st As String

        '1, initialize css style
        If stsRoot Is Nothing Then Exit Sub

        '2, set field style
        st = ""
        oNodes = stsRoot.SelectNodes("st[@flds!='']")
        For Each oSt In oNodes
            st = oSt.Attributes("id").Value
            fldsSt = oSt.GetAttribute("flds")
            ids = fldsSt.Split(",")
            For i = 0 To UBound(ids)
                tNode = tsNode.SelectSingleNode("t/f[@i='" & ids(i) & "']")
                If Not tNode Is Nothing Then
                    tNode.SetAttribute("st", st)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Builds one InputVars element per rule with input variables, each holding InputVar children
    ''' parsed from the comma-separated list.
    ''' </summary>
    Private Sub GetInputParaInRules(ByRef inputsRoot As XmlElement)
        Dim params, param1
        Dim m As XmlElement
        Dim n As XmlElement, k As Integer, ub As Integer
        Dim doc As New XmlDocument
        Dim qry As ESCore11.cRuleQry, pos As Integer
        Dim sInputs As String, sParam As String, bt As String

        sInputs = ""
        inputsRoot = doc.CreateElement("allInputVars")
        For i As Integer = 1 To m_oRuleQrys.Count
            qry = m_oRuleQrys.Item(i)
            With qry
                sInputs = .InputVars
                If sInputs <> "" Then
                    m = doc.CreateElement("InputVars")
                    inputsRoot.AppendChild(m)
                    m.SetAttribute("id", .RuleId)
                    m.SetAttribute("rulename", .RuleName)
                    params = Split(sInputs, ",")
                    ub = UBound(params)
                    For k = 0 To ub
                        n = doc.CreateElement("InputVar")
                        param1 = params(k)
                        ' An entry needs "[": "qty[N]" gives name "qty" and bt "N" (one character
                        ' after the bracket); entries without it are skipped.
                        pos = InStr(1, param1, "[")
                        If pos = 0 Then
                            Continue For
                        End If
                        sParam = Mid(param1, 1, pos - 1)
                        bt = Mid(param1, pos + 1, 1)
                        n.SetAttribute("name", sParam)
                        n.SetAttribute("bt", bt)
                        m.AppendChild(n)
                    Next
                End If
            End With
        Next
    End Sub


    Private Sub setSheetToNo(ByVal chartsNode As XmlElement, ByVal bkNode As XmlElement)
    End Sub

    Private Function testIsReadOnly() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Fills maMenus once per instance; it uses Add, so a second call on the same instance throws
    ''' on duplicate keys.
    ''' </summary>
    Public Sub dealMenu(ByVal thisBook As BookProp)
        If thisBook.IsReadOnly Then
            dealMenu_hideAllBtn()
        Else
            ' Query-only cases hide everything, then btnQry (just added as hidden) is switched
            ' back to show.
            If thisBook.QryOnly Then
                dealMenu_hideAllBtn()
                If maMenus.ContainsKey("btnQry") Then
                    maMenus.Item("btnQry") = "show"
                End If
            Else
                maMenus.Add("btnQry", "hidden")
                If thisBook.WiId <> "" Then
                    If Not thisBook.CanSaveTempWi Or thisBook.NoTempSave Then    '是否可以临时保存1.7
                        maMenus.Add("btnSaveTempWi", "hidden")

                    End If
                    If Not thisBook.CanUntreadWi Then
                        maMenus.Add("btnUntreadWi", "hidden")
                    End If
                Else
                    maMenus.Add("btnSaveTempWi", "hidden")
                    maMenus.Add("btnUntreadWi", "hidden")
                End If
            End If
            ' btnAppRules exists only on the query-only path, so "show" takes effect there only.
            If thisBook.hasRulesManual Then
                If maMenus.ContainsKey("btnAppRules") Then
                    maMenus.Item("btnAppRules") = "show"
                End If
            Else
                ' Setting through the Hashtable indexer adds the key when absent, so both branches
                ' leave btnAppRules disabled.
                If maMenus.ContainsKey("btnQry") Then
                    maMenus.Item("btnAppRules") = "disable"
                Else
                    maMenus.Add("btnAppRules", "disable")
                End If
            End If
        End If
        ' And binds before Or: printing is disabled when the user cannot print, or when the
        ' template's no-save-no-print property is set for a new case.
        If Not thisBook.canPrintCase Or m_oTmp.Prop.NoSaveNoPrint And thisBook.IsNew Then   '不可导出Xls。1,3
            maMenus.Add("tbtn_print", "disable")
            maMenus.Add("tbtn_print_preview", "disable")
            '将打印按钮设置为dropdown后，下拉菜单的禁用设置中出现“自定义”
            maMenus.Add("tbtn_print_custom", "disable")
        End If
        ' The schedule button only makes sense for work items.
        If thisBook.WiId = "" Then
            maMenus.Add("btnSchedule", "hidden")
        End If

        ' This replaces the table set loaded by TmpInstance_. A report with no tables cannot be
        ' saved; a read-only or query-only case already has the save button hidden.
        m_oESTabs = New ESCore11.ESxlTables
        m_oESTabs.connect(thisConn.m_state, thisConn.conn)
        If Not m_oESTabs.GetAll(thisBook.RtId, thisConn.conn, True) Then Err.Raise(m_oESTabs.errNumber, , m_oESTabs.errDescription)
        If m_oESTabs.Count = 0 AndAlso Not maMenus.ContainsKey("btnSave") Then
            maMenus.Add("btnSave", "disable")    '如果报表模板没有字段时,无法执行保存操作
        End If

    End Sub

    '在快捷菜单中增加启用规则的菜单项
    Public Sub dealRuleMenu(ByVal btnName As String, ByVal sText As String)
        ' Add throws if the same button name is registered twice.
        maRuleMenus.Add(btnName, sText)
    End Sub

    ''' <summary>
    ''' Adds every edit-related button, so callers must not have added these keys already.
    ''' </summary>
    Private Sub dealMenu_hideAllBtn()
        maMenus.Add("btnSave", "hidden")
        maMenus.Add("btnQry", "hidden")
        maMenus.Add("btnSaveTempWi", "hidden")    '起草复审，起草转办有效，流程管理按钮隐藏
        maMenus.Add("btnUntreadWi", "hidden")
        maMenus.Add("btnAppRules", "disable")
    End Sub

    ''' <summary>
    ''' Fills clientHash with tree specs for tree or list fields that name a tree, and for every
    ''' dynamic field; the hash is cleared first.
    ''' </summary>
    Public Sub GetTreeInfo(ByRef clientHash As Hashtable, ByRef tpRoot As XmlElement, ByRef tsNode As XmlElement)
        Dim fld As ES.Field

        Dim st As editStyle

        Dim field As ESCore11.ESxlField
        Dim tab As ESCore11.ESxlTable
        Dim elements As XmlNodeList
        Dim el As XmlElement
        Dim treeStdList As ESCore11.ESxlFldStdList
        Dim stdList As ESCore11.CesFldStdList

        clientHash.Clear()
        ' The query picks tree and list fields that carry a tree, plus every dynamic field.
        elements = tsNode.SelectNodes("t/f[((@s=" _
            & editStyle.tree _
            & " or @s=" & editStyle.list & ") and @tree!='') or @s=" & editStyle.dynamic & "]")
        If elements.Count = 0 Then Exit Sub

        For Each el In elements
            st = CType(el.GetAttribute("s"), editStyle)
            fld = New ES.Field(el)
            ' Dynamic fields take their trees from the dictionary field's std lists, located by
            ' the parent table's and the field's "n" attributes.
            If st = editStyle.dynamic Then
                tab = Me.m_oESTabs.Item(el.ParentNode.Attributes("n").Value)
                field = tab.Fields.Item(el.GetAttribute("n"))
                treeStdList = field.FldStdList
                For k As Integer = 1 To treeStdList.Count
                    stdList = treeStdList.Item(k)

                    ' Each std list overwrites the node's tree and tpara before its spec is
                    ' registered, so the last list's values stay on the node.
                    el.SetAttribute("tree", stdList.stdName)
                    If Not String.IsNullOrEmpty(stdList.stdFilterSpec) Then
                        SetFNodeTPara(stdList.stdFilterSpec, el)
                    End If
                    GetTreeInfo_1(fld, clientHash, tpRoot)
                Next
            Else
                GetTreeInfo_1(fld, clientHash, tpRoot)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Registers one entry per "tree,fieldId" key in clientHash("treeSpec"), holding the field id
    ''' and its tpara ids converted to coordinates relative to the field's table.
    ''' </summary>
    Private Sub GetTreeInfo_1(ByRef field As ES.Field, ByRef clientHash As Hashtable, ByRef tpRoot As XmlElement)
        If Not field.tree Is Nothing Then
            Dim htSpecs As Hashtable
            Dim sTemp, sTPara As String
            Dim arrTpara() As String
            Dim sParaId As String
            Dim oPara As ES.Field

            Dim arrNew As ArrayList

            If Not clientHash.ContainsKey("treeSpec") Then
                clientHash.Add("treeSpec", New Hashtable)
            End If

            htSpecs = clientHash("treeSpec")

            ' A key such as "dept,15" is added once; later fields with the same key are ignored.
            If Not htSpecs.ContainsKey(field.tree & "," & field.fieldId) Then
                sTemp = field.tpara
                sTPara = ""

                If Not sTemp Is Nothing Then
                    arrTpara = sTemp.Split(",")
                    ' Each tpara id becomes coordinates, joined by commas in the same order as in
                    ' tpara.
                    For Each sParaId In arrTpara
                        oPara = New ES.Field(tpRoot, sParaId)
                        If sTPara.Length > 0 Then
                            sTPara = sTPara & ","
                        End If
                        sTPara = sTPara & oPara.coordinatesEx(field.tabId)
                    Next
                End If

                arrNew = New ArrayList(2)
                arrNew.Add((field.fieldId))
                arrNew.Add((sTPara))

                htSpecs.Add(field.tree & "," & field.fieldId, arrNew)
                clientHash("treeSpec") = htSpecs
            End If
        End If
    End Sub

    Public Enum clickedBtnSave
        notClicked = 0
        ''' <summary>
        ''' Takes the value 1 by following notClicked.
        ''' </summary>
        clicked
    End Enum
End Class
