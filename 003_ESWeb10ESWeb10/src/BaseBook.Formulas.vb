' Collects the formula cells that need recalculating from the workbook's XML trees into
' mhFormulaCells, keyed by joinId(sheet, row, column), then passes that set to
' moCalculator.doCalculate, which fills mhResult, and clears it. Page load runs
' getFomulaCellsOnPageLoad and then calFomulasOnPageLoad; a row or column expansion runs
' calFormulasOnExpened, which queues the affected range, its dependents and ROW()/COLUMN()
' formulas. Each gathering routine skips ids already in mhFormulaCells, so the first routine to
' record a cell keeps its formula. Separate routines mark conditional-format and validation cells
' through pushInHashTable, while GetTables, GetESRules_ and case_FillPropFromLocal_ load table,
' rule and fill-property data over the shared connection.
Imports System.Xml
Imports System.Collections
Imports ESCommon
Imports ESCore11

Partial Public Class BaseBook

    ''' <summary>
    ''' Marks cells as CondtionFmt through pushInHashTable in two passes: first every cell of each
    ''' rule range, then the cells that each pc element refers to.
    ''' </summary>
    Private Sub getAutoChgByFmtCondition()
        '条件格式规则中的自动切换事件
        Dim r As Integer, c As Integer
        Dim r1 As Integer '自动切换位置边界
        Dim c1 As Integer
        Dim r2 As Integer
        Dim c2 As Integer
        Dim ir As Integer, ic As Integer
        Dim oFcsAllRoot As XmlElement
        oFcsAllRoot = moFcsAllRoot
        ' Leaves early when there is no root or it is empty, so both passes can assume the root
        ' exists.
        If oFcsAllRoot Is Nothing OrElse oFcsAllRoot.ChildNodes.Count = 0 Then Exit Sub
        Dim oRngXms As XmlNodeList
        ' The predicate keeps only rng elements whose fcs parent also holds at least one fc child.
        oRngXms = oFcsAllRoot.SelectNodes("fcs/rng[../fc]")
        Dim oRngXm As XmlElement
        Dim oPcXm As XmlElement
        Dim rngXm As XmlElement
        Dim sSheetIndex As String
        For Each oRngXm In oRngXms
            sSheetIndex = oRngXm.Attributes("sh").Value
            ' Attribute strings are converted implicitly to Integer, so each rng must carry
            ' numeric r1, c1, r2 and c2.
            r1 = oRngXm.GetAttribute("r1")
            c1 = oRngXm.GetAttribute("c1")
            r2 = oRngXm.GetAttribute("r2")
            c2 = oRngXm.GetAttribute("c2")
            For r = r1 To r2
                For c = c1 To c2
                    pushInHashTable(sSheetIndex, r, c, ESCal10.CellTypeEnum.CondtionFmt)
                Next c
            Next r
        Next
        ' Reuses the list variable for every pc element at any depth under the root.
        oRngXms = oFcsAllRoot.GetElementsByTagName("pc")

        For Each oPcXm In oRngXms
            ' The rule range is read from the pc's great-grandparent, while the sheet index comes
            ' from the pc itself.
            rngXm = oPcXm.ParentNode.ParentNode.ParentNode.SelectSingleNode("rng")
            sSheetIndex = oPcXm.Attributes("sh").Value
            ' A multi-cell rule range needs its parameter block worked out per cell. For example,
            ' with rng rows 2 to 3 in column 5, getParamsRng runs for (2,5) and (3,5), and every
            ' cell of each returned block is marked.
            If CLng(rngXm.GetAttribute("r2")) > CLng(rngXm.GetAttribute("r1")) _
                Or CLng(rngXm.GetAttribute("c2")) > CLng(rngXm.GetAttribute("c1")) Then
                r1 = rngXm.GetAttribute("r1")
                c1 = rngXm.GetAttribute("c1")
                r2 = rngXm.GetAttribute("r2")
                c2 = rngXm.GetAttribute("c2")
                For r = r1 To r2
                    For c = c1 To c2
                        '获取每个单元格的公式串
                        Dim nr1, nr2, nc1, nc2 As Integer
                        moCalculator.getParamsRng( _
                        rngXm, oPcXm, r, c, _
                        nr1, nc1, nr2, nc2, False, False)
                        For ir = nr1 To nr2
                            For ic = nc1 To nc2
                                pushInHashTable(sSheetIndex, ir, ic, ESCal10.CellTypeEnum.CondtionFmt)
                            Next ic
                        Next ir
                    Next c
                Next r
            Else
                ' A single-cell rule range uses the pc's own rectangle directly.
                r1 = oPcXm.GetAttribute("r1")
                c1 = oPcXm.GetAttribute("c1")
                r2 = oPcXm.GetAttribute("r2")
                c2 = oPcXm.GetAttribute("c2")
                For r = r1 To r2
                    For c = c1 To c2
                        pushInHashTable(sSheetIndex, r, c, ESCal10.CellTypeEnum.CondtionFmt)
                    Next c
                Next r
            End If
        Next
    End Sub
    ''' <summary>
    ''' Marks as DataVld each cell of every rng whose dvs parent holds a dv with t=1; moTsNode must
    ''' be set before this runs.
    ''' </summary>
    Private Sub getAutoChgByDataValidation()
        Dim r As Integer, c As Integer
        Dim r1 As Integer '自动切换位置边界
        Dim c1 As Integer
        Dim r2 As Integer
        Dim c2 As Integer
        Dim oTsNode As XmlElement
        oTsNode = Me.moTsNode
        Dim oRngXms As XmlNodeList
        oRngXms = oTsNode.SelectNodes("dvs/rng[../dv/@t=1]")
        Dim oRngXm As XmlElement
        Dim sSheetIndex As String
        For Each oRngXm In oRngXms
            sSheetIndex = oRngXm.Attributes("sh").Value
            r1 = oRngXm.GetAttribute("r1")
            c1 = oRngXm.GetAttribute("c1")
            r2 = oRngXm.GetAttribute("r2")
            c2 = oRngXm.GetAttribute("c2")
            For r = r1 To r2
                For c = c1 To c2
                    pushInHashTable(sSheetIndex, r, c, ESCal10.CellTypeEnum.DataVld)
                Next c
            Next r
        Next

    End Sub
    ''' <summary>
    ''' Gathers the cells first and calculates only when NeedCalFormulas is set; otherwise the
    ''' gathered set stays in mhFormulaCells for a later CalFormulas.
    ''' </summary>
    Private Sub calFomulasOnPageLoad(Optional ByVal expandedForm As Boolean = False)
        '获取页面加载时需要计算的单元格信息
        getFomulaCellsOnPageLoad()
        '计算所有公式单元格
        If Me.NeedCalFormulas Then Me.CalFormulas()
    End Sub
    ''' <summary>
    ''' The affected index range is insertIdx to insertIdx+lNum-1; insertIdx 5 with lNum 3 gives 5
    ''' to 7, on rows when insertFlag is "r" and on columns otherwise.
    ''' </summary>
    Private Sub calFormulasOnExpened(ByVal isInsert As Boolean, ByVal insertFlag As String, _
                ByVal insertIdx As Integer, ByVal lNum As Integer, ByVal iSheetNo As Integer)

        Dim xmlChilds As XmlNodeList
        Dim oNode As XmlElement
        Dim txtToFind As String
        ' Nothing is queued when there are no formulas or lNum is zero or negative.
        If Me.moFsRoot.ChildNodes.Count = 0 Then Exit Sub
        If lNum <= 0 Then Exit Sub
        '1、需要计算的单元格或行列
        GetNeedCalOnRng(insertFlag, iSheetNo, insertIdx, insertIdx + lNum - 1)
        ' When isInsert is False, the sheet's RngPrams properties (SheetInfo is zero-based, hence
        ' iSheetNo-1) bound the other axis, and the dependents of each cell in the block are
        ' queued.
        If Not isInsert Then
            Dim ir1, ir2, ic1, ic2 As Long
            If insertFlag = "r" Then '行
                ir1 = insertIdx : ir2 = insertIdx + lNum - 1
                ic1 = getProp(SheetInfo.Item(iSheetNo - 1), "RngPramsC1", 0)
                ic2 = getProp(SheetInfo.Item(iSheetNo - 1), "RngPramsC2", 0)
            Else
                ir1 = getProp(SheetInfo.Item(iSheetNo - 1), "RngPramsR1", 0)
                ir2 = getProp(SheetInfo.Item(iSheetNo - 1), "RngPramsR2", 0)
                ic1 = insertIdx : ic2 = insertIdx + lNum - 1
            End If
            ' getProp defaults to 0, so a sheet without a parameter range on that axis skips this
            ' step.
            If ir1 > 0 AndAlso ir2 > 0 AndAlso ic1 > 0 AndAlso ic2 > 0 Then
                GetNeedCalParamOnRng(iSheetNo, ir1, ic1, ir2, ic2)
            End If
        End If

        ' Formulas that use ROW() or COLUMN() can change whenever positions shift.
        txtToFind = IIf(insertFlag = "r", "ROW()", "COLUMN()")
        '2、其它位置的自动维护入口（包括引用发生变化的和相对地址公式）
        xmlChilds = moFsRoot.SelectNodes("fm/rcs/rc[../../txt[contains(text(),'" & txtToFind & "')]]")
        For Each oNode In xmlChilds
            GetNeedCalOnRCNode(oNode, False)
        Next
        '3、计算所有公式单元格
        If Me.NeedCalFormulas Then Me.CalFormulas()
    End Sub
    ''' <summary>
    ''' calAllFormulas_ chooses between two strategies: queue the parameter-free formulas plus the
    ''' dependents of non-empty cells, or queue the flagged cells, their dependents, and then every
    ''' rc block's blank cells.
    ''' </summary>
    Private Sub getFomulaCellsOnPageLoad()


        If moFsRoot Is Nothing OrElse moFsRoot.ChildNodes.Count = 0 Then Exit Sub
        Dim rng As XmlElement
        '1、自动计算的需要列入
        Dim bAllCalFormula As Boolean
        bAllCalFormula = calAllFormulas_()
        Dim xmlNodes As XmlNodeList
        ' Cells flagged fs=1 with no inf attribute; the sheet number comes from the parent cssh
        ' element's i attribute.
        xmlNodes = moCsRoot.SelectNodes("cssh/c[@fs=1 and not(@inf)]")
        Dim i As Integer, j As Integer, k As Integer
        For Each rng In xmlNodes
            With rng
                i = CType(CType(.ParentNode, XmlElement).GetAttribute("i"), Integer)
                j = CType(.GetAttribute("r1"), Integer)
                k = CType(.GetAttribute("c1"), Integer)
                Dim id As String, rc As XmlElement
                id = joinId(i, j, k)
                ' An id already queued jumps to the con label at the end of the loop body.
                If mhFormulaCells.ContainsKey(id) Then GoTo con
                '1)记录公式单元格
                rc = CType(moFsRoot.SelectSingleNode("fm/rcs/rc[@sh='" & i.ToString & "' and  @r1<=" & j.ToString & " and @r2>=" & j.ToString & " and @c1<=" & k.ToString & " and @c2>=" & k.ToString & "]"), XmlElement)
                If Not rc Is Nothing Then
                    mhFormulaCells.Add(id, ESCalculator.getFormulaDeep(j, k, rc))
                End If

                ' In partial mode, dependents are queued here; in full mode they are reached later
                ' through cells with values.
                If Not bAllCalFormula Then
                    '2)记录依赖于这个单元格的单元格里的公式
                    Call moCalculator.getNeedCalCellsByParam(i, j, k, mhFormulaCells)
                End If
con:
            End With
        Next

        If bAllCalFormula Then
            '2、没有pc节点的行列公式需要列入
            xmlNodes = moFsRoot.SelectNodes("fm/rcs/rc[count(pc)=0]")
            For Each rng In xmlNodes
                GetNeedCalOnRCNode(rng, False)
            Next
            '3、内容值不为空的单元格，计算依赖于它的公式
            xmlNodes = moCsRoot.SelectNodes("cssh/c[./val[@v!='' and @v!='0']]")
            For Each rng In xmlNodes
                With rng
                    i = CType(CType(.ParentNode, XmlElement).GetAttribute("i"), Integer)
                    j = CType(.GetAttribute("r1"), Integer)
                    k = CType(.GetAttribute("c1"), Integer)
                    '找到依赖于这个单元格的单元格，记录里面的公式
                    moCalculator.getNeedCalCellsByParam(i, j, k, mhFormulaCells)
                End With

            Next
        Else

            ' Each rc block uses the default onlyCalBlank True, so only its cells whose current
            ' value is empty or "0" are queued.
            xmlNodes = moFsRoot.SelectNodes("fm/rcs/rc")
            '  Rc中的数据一定要分单元格像Cs中的数据一样记录每个单元格，防止动态扩展的时候遗漏
            For Each rng In xmlNodes
                GetNeedCalOnRCNode(rng)
            Next
        End If
    End Sub

    '如果RCNode第二行的单元格引用了其它单元格，那么第二行的所有单元格CS节点都会复制，第一行不会复制，故会出现第一行的Rc信息没有在CS中的情况
    Public Sub GetNeedCalOnRCNode(ByVal oRcNode As XmlElement, Optional ByVal onlyCalBlank As Boolean = True)
        '重新计算当前行列号的单元格
        Dim iSheetNo As Integer
        Dim aryR As ArrayList
        Dim aryC As ArrayList
        Dim hC As Hashtable
        Dim iR1, iC1, iR2, iC2 As Integer
        Dim iR, iC As Integer
        Dim txt As String
        With oRcNode
            iSheetNo = CType(.GetAttribute("sh"), Integer)
            iR1 = CType(.GetAttribute("r1"), Integer)
            iC1 = CType(.GetAttribute("c1"), Integer)
            iR2 = CType(.GetAttribute("r2"), Integer)
            iC2 = CType(.GetAttribute("c2"), Integer)
            ' moArrV holds one row list per sheet (zero-based); each row is a list of Hashtables
            ' read by the "v" key, and it is consulted only when onlyCalBlank is True.
            aryR = moArrV.Item(iSheetNo - 1)
            For iR = iR1 To iR2
                If onlyCalBlank Then aryC = aryR.Item(iR)
                For iC = iC1 To iC2
                    txt = joinId(iSheetNo, iR, iC)
                    '如果该单元格已经有设置了维护关系的话应该是按照Cs次序搜索的，不需要再放到缓冲
                    If Not mhFormulaCells.ContainsKey(txt) Then
                        If onlyCalBlank Then hC = aryC.Item(iC)
                        ' A cell is queued when no filtering is asked for or its value is empty or
                        ' "0"; each queued cell then has its dependents queued as well.
                        If (Not onlyCalBlank) OrElse (hC.Item("v") = "" OrElse hC.Item("v") = "0") Then
                            mhFormulaCells.Add(txt, ESCalculator.getFormulaDeep(iR, iC, oRcNode))
                            '搜索引用副本
                            moCalculator.getNeedCalCellsByParam(iSheetNo, iR, iC, mhFormulaCells)
                        End If
                    End If
                Next iC
            Next iR
        End With
    End Sub
    '一个参数单元格中指定范围内的单元格
    Private Sub GetNeedCalParamOnRng(ByVal iSheetNo As Integer, _
            ByVal r1 As Integer, ByVal c1 As Integer, _
            ByVal r2 As Integer, ByVal c2 As Integer)
        Dim iR, iC As Integer
        Dim txt As String
        ' Only dependents are queued here, never the cells themselves; ids already present are
        ' skipped.
        For iR = r1 To r2
            For iC = c1 To c2
                txt = joinId(iSheetNo, iR, iC)
                '如果该单元格已经有设置了维护关系的话应该是按照Cs次序搜索的，不需要再放到缓冲
                If Not mhFormulaCells.ContainsKey(txt) Then
                    moCalculator.getNeedCalCellsByParam(iSheetNo, iR, iC, mhFormulaCells)
                End If
            Next iC
        Next iR

    End Sub

    ''' <summary>
    ''' Queues every rc cell that lies within the index range rng1 to rng2 on the chosen axis,
    ''' together with its dependents.
    ''' </summary>
    Private Sub GetNeedCalOnRng(ByVal flag As String, ByVal iSheetNo As Integer, ByVal rng1 As Integer, ByVal rng2 As Integer)
        '重新计算当前行列号的单元格
        Dim xmlChilds As XmlNodeList
        Dim oChildNode As XmlElement
        Dim sAttr As String = IIf(flag = "r", "r", "c")
        ' Overlap test on one axis: the block starts at or before rng2 and ends at or after rng1.
        xmlChilds = Me.moFsRoot.SelectNodes("fm/rcs/rc[@sh='" & iSheetNo.ToString & "' and  @" & sAttr & "1<=" & rng2.ToString & " and @" & sAttr & "2>=" & rng1.ToString & "]")
        If xmlChilds.Count = 0 Then Exit Sub
        Dim iR1, iC1, iR, iC As Integer
        Dim i, j As Integer
        Dim txt As String
        For Each oChildNode In xmlChilds
            iR1 = oChildNode.GetAttribute("r1")
            iC1 = oChildNode.GetAttribute("c1")
            iR = oChildNode.GetAttribute("r2")
            iC = oChildNode.GetAttribute("c2")
            If flag = "r" Then
                '行
                iR1 = Math.Max(iR1, rng1)
                iR = Math.Min(iR, rng2)
            Else
                iC1 = Math.Max(iC1, rng1)
                iC = Math.Min(iC, rng2)
            End If
            For i = iR1 To iR
                For j = iC1 To iC
                    txt = joinId(iSheetNo, i, j)
                    '如果该单元格已经有设置了维护关系的话应该是按照Cs次序搜索的，不需要再放到缓冲
                    If Not mhFormulaCells.ContainsKey(txt) Then
                        mhFormulaCells.Add(txt, ESCalculator.getFormulaDeep(i, j, oChildNode))
                        moCalculator.getNeedCalCellsByParam(iSheetNo, i, j, mhFormulaCells)
                    End If
                Next j
            Next i
        Next oChildNode
    End Sub
    ''' <summary>
    ''' Runs the calculator on the queued set and then clears it, so the next gathering starts
    ''' empty; an empty set does nothing.
    ''' </summary>
    Public Sub CalFormulas()
        '计算所有对象
        If mhFormulaCells.Count = 0 Then Exit Sub
        moCalculator.doCalculate(mhFormulaCells, mhResult)
        '运行后应该清空
        mhFormulaCells.Clear()
    End Sub
    Private Sub GetTables()
        Dim nTabs As Integer
        Dim xlTab As ESxlTable
        ' After the first load, a later call only re-runs AdjustXlDtRngFromXml.
        If Not m_oESTabs Is Nothing Then
            Call AdjustXlDtRngFromXml()
            Exit Sub
        Else
            m_oESTabs = New ESxlTables
        End If

        m_oESTabs.Connect(thisConn.m_state, thisConn.conn)

        '只获取显示的表
        If Not m_oESTabs.GetAll(thisBook.RtId, thisConn.conn, -1) Then Err.Raise(m_oESTabs.errNumber, , _
			m_oESTabs.errDescription)

        m_oTabs = New xlTables
        With m_oESTabs
            nTabs = .Count
            Dim xlTabs() As String
            Dim fldIds As String = ""
            Dim fillProp As String = case_FillPropFromLocal_(thisBook.RtId, fldIds)
            Dim i As Integer, j As Integer, oTab As xlTable
            For i = 1 To nTabs
                xlTab = m_oESTabs.Item(i)
                ' A pivot table becomes three xlTable entries with modes 1, 2 and 0; any other
                ' style becomes one entry with mode -1.
                If xlTab.style <> CESEnum_TabStyle.ES_ST_Pivot Then
                    oTab = New xlTable
                    initTables_1Tab_(oTab, xlTab, fillProp, -1, fldIds)
                    m_oTabs.Add(oTab)
                Else
                    xlTabs = Split("1,2,0", ",") '数据表、列头、行头 :2为数据的行列头宽度，1为列头、0为行头
                    For j = 0 To UBound(xlTabs)
                        oTab = New xlTable
                        initTables_1Tab_(oTab, xlTab, fillProp, CInt(xlTabs(j)), fldIds)
                        m_oTabs.Add(oTab)
                    Next j
                End If
            Next i
            '触发式规则 fld 属性规则
            Rule_setFldPropTriggerRule()
            '需要调整所有工作表底层的控件信息
            AdjustXlDtRngFromXml()
        End With

    End Sub
    Private Sub GetESRules_()
        Dim filter As CESType_FilterRule
        ' Rules are loaded once; later calls return at once.
        If Not m_oRuleQrys Is Nothing Then
            Exit Sub
        End If
        m_oRuleQrys = New ESRules
        m_oRuleQrys.conn(thisConn.m_state)
        With filter
            .rtIds = thisBook.RtId
            .RuleType = CStr(0)
            ' The workflow filter is set only for a positive wftId.
            If thisBook.wftId > 0 Then
                .wftId = thisBook.wftId
            End If
        End With
        m_oRuleQrys.setFilter(filter)

        If Not m_oRuleQrys.GetAllRuleQrys(thisConn.conn) Then Err.Raise(m_oRuleQrys.errNumber, , m_oRuleQrys.errDescription)
    End Sub

End Class
Partial Public Class BaseBook

    ''' <summary>
    ''' Reads the Rt_FillProp row for rtId, returning field 1 and writing field 4 into the ByRef
    ''' argument; with no row it returns "" and leaves the argument as passed.
    ''' </summary>
    Private Function case_FillPropFromLocal_(ByVal rtId As String, ByRef fldIdsHasAutoIdBeforeSave As String) As String
        '定位时查询关系，得到最后实际保存自动编号时的信息（考虑到打开报表设置信息后有保存空间）
        Dim fillProp As String = ""
        Dim osqlCs(1) As CESType_dbCol
        Dim oRs As IRecordset
        With osqlCs(1)
            Call DBPub.SetDbCol(osqlCs(1), rtId, "rtId")
        End With
        oRs = m_oDba.SelectTable("Rt_FillProp", "*", osqlCs, , , , 0, 0)
        If Not oRs.EOF Then
            fillProp = oRs.Fields(1)
            fldIdsHasAutoIdBeforeSave = oRs.Fields(4)
        End If
        Return fillProp
    End Function
End Class
