' Gathers the formula cells that need recalculation, runs them, loads table, field and before-save
' rule definitions from the database, and copies sheet tables into the local database. The
' page-load and range-expansion paths add cells to the shared dictionary mhFormulaCells, keyed by
' PubWeb.joinId(sheet, row, column) and valued with ESCalculator.getFormulaDeep. Each path also
' asks moCalculator for dependent cells, and CalFormulas then passes the dictionary to
' moCalculator.doCalculate with mhResult and empties it. GetTables builds m_oTabs from the stored
' ESxlTables, splitting each template table into three xlTables. xl_2_localDb writes every table
' of m_oTabs inside one transaction.
Imports System.Xml
Imports VB = Microsoft.VisualBasic
Imports ESCommon
Imports ESCore11

Partial Public Class BaseBook

#Region "xls2txt"
#Region "Define module variables"
#Region "Public"
    'for data operation

#End Region
#Region "private"
    '数据库对象
#End Region
#End Region
#End Region

#Region "xls_compile"

    '数据库表定义和底稿格式控制
    '将底稿格式默认数据导入 RDBMS 数据库以后，在FillProp 的local_设置中将得到的线性数据库表转换为二维数据库表
#End Region

#Region "Cal Formulas and Cal Triggers"
    ''' <summary>
    ''' Marks each cell of the inclusive rectangle r1..r2, c1..c2 as OnChange through
    ''' pushInHashTable. For example, r1=2, r2=3, c1=5, c2=5 marks (2,5) and (3,5); if r2 is less
    ''' than r1, no cell is marked.
    ''' </summary>
    Private Sub getAutoChgByDataValidation()
        Dim r As Integer
        Dim c As Integer
        Dim c2 As Integer
        ' The predicate keeps a rng when its parent dvs holds any dv child with t=1, not a dv
        ' paired with that particular rng.
        For Each xnRng As XmlElement In moTsNode.SelectNodes("dvs/rng[../dv/@t=1]")
            Dim sSheetNo As String = xnRng.Attributes("sh").Value
            Dim r1 As Integer = CInt(xnRng.GetAttribute("r1"))
            Dim c1 As Integer = CInt(xnRng.GetAttribute("c1"))
            Dim r3 As Integer = CInt(xnRng.GetAttribute("r2"))
            c2 = CInt(xnRng.GetAttribute("c2"))
            For r = r1 To r3
                For c = c1 To c2
                    pushInHashTable(sSheetNo, r, c, CESEnum_CeltP.OnChange)
                Next
            Next
        Next
    End Sub
#Region "Cal Formulas on PageLoad"

    ''' <summary>
    ''' Gathering always runs first, and CalFormulas runs only when NeedCalFormulas says so.
    ''' </summary>
    Private Sub calFomulasOnPageLoad(Optional ByVal expandedForm As Boolean = False)
        getFomulaCellsOnPageLoad()
        If Me.NeedCalFormulas Then CalFormulas()
    End Sub
#End Region

#Region "Cal Formulas on expanding Rng"

    ''' <summary>
    ''' Recalculates after lNum rows (insertFlag "r") or columns (any other flag) are affected
    ''' starting at insertIdx. It adds formula cells overlapping that band, and adds parameter
    ''' dependents only when isInsert is False. It then re-adds every formula range whose text uses
    ''' ROW() or COLUMN(), because those results depend on position.
    ''' </summary>
    Private Sub calFormulasOnExpened(ByVal isInsert As Boolean, ByVal insertFlag As String, _
                                    ByVal insertIdx As Integer, ByVal lNum As Integer, ByVal iSheetNo As Integer)
        ' With no formula definitions there is nothing to recalculate, so the remaining steps are
        ' skipped.
        If moFsRoot.ChildNodes.Count = 0 Then Exit Sub
        '插入行数，首列插入空行。
        If lNum <= 0 Then Exit Sub
        ' The band is inclusive: insertIdx=5 and lNum=3 give 5..7.
        GetNeedCalOnRng(insertFlag, iSheetNo, insertIdx, insertIdx + lNum - 1)
        Dim sFunArgName As String
        Dim R1 As Long
        Dim C1 As Long
        Dim R2 As Long
        Dim C2 As Long
        If Not isInsert Then
            If insertFlag = "r" Then
                R1 = insertIdx
                R2 = insertIdx + lNum - 1
                ' SheetInfo is indexed from zero, so sheet number n reads entry n-1, and a missing
                ' property yields 0.
                C1 = PubWeb.getProp(SheetInfo(iSheetNo - 1), "RngPramsC1", 0)
                C2 = PubWeb.getProp(SheetInfo(iSheetNo - 1), "RngPramsC2", 0)
            Else
                R1 = PubWeb.getProp(SheetInfo(iSheetNo - 1), "RngPramsR1", 0)
                R2 = PubWeb.getProp(SheetInfo(iSheetNo - 1), "RngPramsR2", 0)
                C1 = insertIdx
                C2 = insertIdx + lNum - 1
            End If

            ' A 0 bound means the sheet has no stored range property, so the dependent scan is
            ' skipped.
            If R1 > 0 AndAlso R2 > 0 AndAlso C1 > 0 AndAlso C2 > 0 Then
                GetNeedCalParamOnRng(iSheetNo, R1, C1, R2, C2)
            End If
        End If

        ' Row changes shift ROW() results and column changes shift COLUMN() results, so only
        ' formulas that use the matching function are re-added.
        sFunArgName = IIf(insertFlag = "r", "ROW()", "COLUMN()")
        ' Selects every rc whose fm ancestor has a txt containing the function name. Passing False
        ' below adds all of their cells whatever their current value.
        Dim oRcs As XmlNodeList = Me.moFsRoot.SelectNodes("fm/rcs/rc[../../txt[contains(text(),'" & sFunArgName & "')]]")
        Dim oRcNode As XmlElement
        For Each oRcNode In oRcs
            GetNeedCalOnRCNode(oRcNode, False)
        Next
        If Me.NeedCalFormulas Then CalFormulas()
    End Sub
#End Region

#Region "getNeedCalCells"

    ''' <summary>
    ''' When calAllFormulas_ is True, full ranges without pc children are added, plus dependents of
    ''' every cell holding a value other than blank or "0". Otherwise, dependents of the flagged
    ''' cells are added, and every range contributes only its blank or "0" cells.
    ''' </summary>
    Private Sub getFomulaCellsOnPageLoad()
        If moFsRoot Is Nothing Then Exit Sub
        '计算公式汇集功能：添加需要重新计算的单元格。
        If moFsRoot.ChildNodes.Count = 0 Then Exit Sub
        Dim bCalAll As Boolean
        bCalAll = calAllFormulas_()

        ' Only cells flagged fs=1 that carry no inf attribute are taken.
        For Each oCell As XmlElement In moCsRoot.SelectNodes("cssh/c[@fs=1 and not(@inf)]")
            With oCell
                Dim iSheetNo As Integer = CInt(CType(.ParentNode, XmlElement).GetAttribute("i"))
                Dim r1 As Integer = CInt(.GetAttribute("r1"))
                Dim c1 As Integer = CInt(.GetAttribute("c1"))
                Dim s As String = PubWeb.joinId(iSheetNo, r1, c1)
                ' The key makes the dictionary a set; the first formula added for a cell wins and
                ' later paths skip it.
                If Not mhFormulaCells.ContainsKey(s) Then
                    ' Finds the rc on the same sheet whose inclusive rectangle contains the cell;
                    ' the comparisons are numeric. For example, r1=2, r2=4, c1=1, c2=3 covers cell
                    ' (3,2).
                    Dim rcNode As XmlElement = moFsRoot.SelectSingleNode("fm/rcs/rc[@sh='" & iSheetNo.ToString & "' and  @r1<=" & r1.ToString & " and @r2>=" & r1.ToString & " and @c1<=" & c1.ToString & " and @c2>=" & c1.ToString & "]")
                    If rcNode IsNot Nothing Then
                        mhFormulaCells.Add(s, ESCalculator.getFormulaDeep(r1, c1, rcNode))
                    End If
                    ' This runs even when no rc covered the cell, so dependents are still
                    ' gathered.
                    If Not bCalAll Then moCalculator.getNeedCalCellsByParam(iSheetNo, r1, c1, mhFormulaCells)
                End If
            End With
        Next
        If bCalAll Then
            ' count(pc)=0 keeps only rc nodes that have no pc child.
            For Each oRCNode As XmlElement In moFsRoot.SelectNodes("fm/rcs/rc[count(pc)=0]")
                GetNeedCalOnRCNode(oRCNode, False)
            Next
            ' Cells without a val child, or whose v is empty or "0", are skipped.
            For Each oCell As XmlElement In moCsRoot.SelectNodes("cssh/c[./val[@v!='' and @v!='0']]")
                With oCell
                    Dim iSheetNo As Integer = CInt(CType(.ParentNode, XmlElement).GetAttribute("i"))
                    Dim r1 As Integer = CInt(.GetAttribute("r1"))
                    Dim c1 As Integer = CInt(.GetAttribute("c1"))
                    moCalculator.getNeedCalCellsByParam(iSheetNo, r1, c1, mhFormulaCells)
                End With
            Next
        Else
            ' onlyCalBlank defaults to True here, so cells already holding a nonzero value keep
            ' it.
            For Each oRCNode As XmlElement In moFsRoot.SelectNodes("fm/rcs/rc")
                GetNeedCalOnRCNode(oRCNode)
            Next
        End If
    End Sub
    ''' <summary>
    ''' moArrV holds one ArrayList of rows per sheet, reached by sheet number minus one. Each row is
    ''' an ArrayList of Hashtables whose "v" entry is the current value. Row and column numbers are
    ''' used directly as indexes, so the lists must reach index r2 and c2.
    ''' </summary>
    Sub GetNeedCalOnRCNode(ByVal oRcNode As XmlElement, Optional ByVal onlyCalBlank As Boolean = True)
        With oRcNode
            Dim arr As ArrayList
            Dim iSheetNo As Integer = CInt(.GetAttribute("sh"))
            Dim r1 As Integer = CInt(.GetAttribute("r1"))
            Dim c1 As Integer = CInt(.GetAttribute("c1"))
            Dim r2 As Integer = CInt(.GetAttribute("r2"))
            Dim c2 As Integer = CInt(.GetAttribute("c2"))
            arr = CType(moArrV.Item(iSheetNo - 1), ArrayList)
            Dim arrR As ArrayList    '行
            Dim hRc As Hashtable ' rc
            Dim iRow As Integer
            Dim iCol As Integer
            For iRow = r1 To r2
                ' The row list is read only when values are checked; with onlyCalBlank False, the
                ' OrElse below returns before hRc is touched.
                If onlyCalBlank Then
                    arrR = CType(arr.Item(iRow), ArrayList)
                End If
                For iCol = c1 To c2
                    Dim s As String = PubWeb.joinId(iSheetNo, iRow, iCol)
                    If Not mhFormulaCells.ContainsKey(s) Then
                        If onlyCalBlank Then
                            hRc = CType(arrR.Item(iCol), Hashtable)
                        End If
                        ' With onlyCalBlank True, a cell is added only when its current value is
                        ' "" or "0", so entered figures are not overwritten.
                        If Not onlyCalBlank OrElse hRc.Item("v") = "" OrElse hRc.Item("v") = "0" Then
                            mhFormulaCells.Add(s, ESCalculator.getFormulaDeep(iRow, iCol, oRcNode))
                            moCalculator.getNeedCalCellsByParam(iSheetNo, iRow, iCol, mhFormulaCells)
                        End If
                    End If
                Next
            Next
        End With
    End Sub
    ''' <summary>
    ''' Adds only the dependents of each cell in the rectangle, never the cells themselves, and
    ''' skips cells already queued.
    ''' </summary>
    Private Sub GetNeedCalParamOnRng(ByVal iSheetNo As Integer, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer)
        Dim iRow As Integer
        Dim iCol As Integer
        For iRow = r1 To r2
            For iCol = c1 To c2
                Dim sRC As String = PubWeb.joinId(iSheetNo, iRow, iCol)
                If Not mhFormulaCells.ContainsKey(sRC) Then
                    moCalculator.getNeedCalCellsByParam(iSheetNo, iRow, iCol, mhFormulaCells)
                End If
            Next
        Next
    End Sub
    '计算汇集公式单元范围和参数单元范围在当前改变的范围内重叠或相邻时，添加到需要计算公式单元集合中。
    Private Sub GetNeedCalOnRng(ByVal flag As String, ByVal iSheetNo As Integer, ByVal rng1 As Integer, ByVal rng2 As Integer)
        Dim r1 As Integer
        Dim c1 As Integer
        Dim r2 As Integer
        Dim c2 As Integer
        Dim nRcs As XmlNodeList
        ' Two spans overlap when start is at most rng2 and end is at least rng1. For example, a
        ' formula range over rows 3..10 overlaps a band 5..7, but one over rows 8..10 does not.
        nRcs = Me.moFsRoot.SelectNodes("fm/rcs/rc[@sh='" & iSheetNo.ToString & "' and  @" & If(flag = "r", "r", "c") & "1<=" & rng2.ToString & " and @" & If(flag = "r", "r", "c") & "2>=" & rng1.ToString & "]")
        ' No overlapping range means nothing to add.
        If nRcs.Count = 0 Then Exit Sub
        Dim oRcNode As XmlElement
        Dim iRow As Integer
        Dim iCol As Integer
        For Each oRcNode In nRcs
            r1 = CInt(oRcNode.GetAttribute("r1"))
            c1 = CInt(oRcNode.GetAttribute("c1"))
            r2 = CInt(oRcNode.GetAttribute("r2"))
            c2 = CInt(oRcNode.GetAttribute("c2"))
            ' Clips only the changed dimension to the band. Rows 3..10 against band 5..7 become
            ' 5..7, while the columns are kept whole.
            If flag = "r" Then
                r1 = Math.Max(r1, rng1)
                r2 = Math.Min(r2, rng2)
            Else
                c1 = Math.Max(c1, rng1)
                c2 = Math.Min(c2, rng2)
            End If

            For iRow = r1 To r2
                For iCol = c1 To c2
                    Dim sRC As String = PubWeb.joinId(iSheetNo, iRow, iCol)
                    If Not mhFormulaCells.ContainsKey(sRC) Then
                        mhFormulaCells.Add(sRC, ESCalculator.getFormulaDeep(iRow, iCol, oRcNode))
                        moCalculator.getNeedCalCellsByParam(iSheetNo, iRow, iCol, mhFormulaCells)
                    End If
                Next
            Next
        Next
    End Sub
#End Region

#Region "mhFormulaCells"

    '20081129 调用Calculator.doCalculate替换了doCalculate
    Public Sub CalFormulas()
        ' An empty dictionary skips the calculator call. After a successful call it is cleared, so
        ' the next gathering starts fresh; if doCalculate raises, the entries remain.
        If mhFormulaCells.Count = 0 Then Exit Sub
        moCalculator.doCalculate(mhFormulaCells, mhResult)
        mhFormulaCells.Clear()
    End Sub
#End Region
#End Region

#Region "Retrieve ES Inf of Layout(Sheet Type: ES Mode or Template Mode)"

    Private Sub GetTables()
        ' Definitions are loaded once; later calls only re-adjust ranges from the XML.
        If Me.m_oESTabs IsNot Nothing Then AdjustXlDtRngFromXml() : Exit Sub
        m_oESTabs = New ESxlTables
        m_oESTabs.connect(Me.thisConn.m_state, Me.thisConn.conn)

        ' A failed load is raised as an error with the number and description from ESxlTables.
        If Not m_oESTabs.GetAll(Me.thisBook.RtId, Me.thisConn.conn, True) Then Err.Raise(m_oESTabs.errNumber, , m_oESTabs.errDescription)

        Dim iTab As Integer
        Dim iHead As Integer
        Dim oESTab As ESxlTable
        m_oTabs = New xlTables
        With m_oESTabs
            Dim iC As Integer = .Count
            Dim fldIdsHasAutoIdBeforeSave As String = ""
            ' Returns the field at index 1 of the Rt_FillProp row as fldsHasAuth, and fills
            ' fldIdsHasAutoIdBeforeSave by reference.
            Dim fldsHasAuth As String = case_FillPropFromLocal_(Me.thisBook.RtId, fldIdsHasAutoIdBeforeSave)
            For iTab = 1 To iC

                oESTab = .Item(iTab)
                ' Non-template tables map to one xlTable each; a template table maps to three.
                If oESTab.style <> CESEnum_TabStyle.eTmlTab Then
                    Dim oTab As New xlTable
                    initTables_1Tab_(oTab, oESTab, fldsHasAuth, , fldIdsHasAutoIdBeforeSave)
                    m_oTabs.Add(oTab)
                Else
                    'Header5、Header6
                    Dim heads = Split("1,2,0", ",")
                    ' The head marks 1, 2 and 0 are converted to Integer for headMark, and this
                    ' order fixes their order in m_oTabs.
                    For iHead = 0 To UBound(heads)
                        Dim oTab As New xlTable
                        initTables_1Tab_(oTab, oESTab, fldsHasAuth, heads(iHead), fldIdsHasAutoIdBeforeSave)
                        m_oTabs.Add(oTab)
                    Next
                End If
            Next
        End With

        ' Runs only after m_oTabs holds every table, and before the range adjustment.
        Rule_setFldPropTriggerRule()

        AdjustXlDtRngFromXml()

    End Sub
    Private Sub GetESRules_()
        ' Rules are loaded once; later calls return at once.
        If Me.m_oRuleQrys IsNot Nothing Then Exit Sub
        m_oRuleQrys = New ESRules
        m_oRuleQrys.conn(Me.thisConn.m_state)
        Dim filter As CESType_FilterRule
        filter.rtIds = Me.thisBook.RtId
        filter.RuleType = CStr(CESEnum_RuleType.eESBeforeSave)
        ' The workflow filter is set only for a positive wftId, so other values leave it unset.
        If Me.thisBook.wftId > 0 Then filter.wftId = Me.thisBook.wftId
        m_oRuleQrys.setFilter(filter)

        ' A failed query is raised as an error with the number and description from ESRules.
        If Not m_oRuleQrys.GetAllRuleQrys(Me.thisConn.conn) Then Err.Raise(m_oRuleQrys.errNumber, , m_oRuleQrys.errDescription)
    End Sub

#Region "initTables_1Tab_"

    ''' <summary>
    ''' Reads only the first Rt_FillProp row matching rtId. With no row, it returns "" and leaves
    ''' the ByRef argument untouched.
    ''' </summary>
    Private Function case_FillPropFromLocal_(ByVal rtId As String, ByRef fldIdsHasAutoIdBeforeSave As String) As String
        Dim strWorkFlowName As String = ""
        Dim dbCols(1) As CESType_dbCol
        DBPub.SetDbCol(dbCols(1), rtId, "rtId", CESEnum_DataType.eNumber)
        Dim rsFillProp As ESCommon.IRecordset
        rsFillProp = m_oDba.SelectTable("Rt_FillProp", "*", dbCols)
        With rsFillProp
            If Not .EOF Then
                strWorkFlowName = .Fields(1)
                fldIdsHasAutoIdBeforeSave = .Fields(4)
            End If
        End With
        Return strWorkFlowName
    End Function

    '       oTab As        表定义信息对象
    '       headMark As    表别标志。不为 -1 时表示向数据采集表 oESTab 重复追加一个 oTab 表
    Private Sub initTables_1Tab_(ByRef xlTab As xlTable, ByRef ESTab As ESxlTable, ByVal fldsHasAuth As String, _
    Optional ByVal headMark As Integer = -1, Optional ByVal fldIdsHasAutoIdBeforeSave As String = "")

        ' Copies one table definition into xlTab along with its fields, computes the bounding
        ' range of the copied fields, and sets the starting record count from the style.
        Dim i As Integer
        Dim rf As Integer
        Dim cf As Integer
        Dim rt As Integer
        Dim ct As Integer
        Dim isHead5 As Boolean
        Dim fldIds As String
        Dim oFld As xlField
        'header 5 时，该表定义实际上是一个数据采集表。
        isHead5 = (ESTab.style = CESEnum_TabStyle.eTmlTab)
        fldIds = ""
        With ESTab
            xlTab.tabId = .Id
            xlTab.TabName = .Name
            xlTab.SheetId = .SheetId
            ' Template copies get distinct local names, such as T7_1, T7_2 and T7_0 for table id
            ' 7.
            If isHead5 Then xlTab.LocalName = "T" & .Id & "_" & headMark

            ' Head mark 0 and non-template tables keep the stored style; head mark 1 becomes
            ' Horizontal and any other mark becomes Vertical.
            If Not isHead5 Or headMark = 0 Then
                xlTab.Style = .style
            Else
                xlTab.Style = VB.IIf(headMark = 1, CESEnum_TabStyle.Horizontal, CESEnum_TabStyle.Vertical)
            End If
            ' All three copies of a template are flagged as cross tables.
            xlTab.IsCross = (.style = CESEnum_TabStyle.eTmlTab)
            xlTab.ExtRightward = .ExtRightward
            xlTab.ExtDownward = .ExtDownward
            rf = 0
            cf = 0
            rt = 0
            ct = 0
            ' A template copy takes only the fields whose headmark equals headMark; other tables
            ' take every field.
            For i = 1 To .Fields.Count
                Dim oField = .Fields.Item(i)
                '非Head5 或者 Haed5，不同的表头类型
                If Not isHead5 OrElse oField.headmark = headMark Then
                    oFld = New xlField
                    oFld.Parent = xlTab
                    oFld.fldId = oField.Id
                    oFld.FldName = oField.Name
                    oFld.LocalName = "F" & oField.Id
                    oFld.BaseType = oField.BaseType
                    oFld.headMark = oField.headmark

                    oFld.hasFormula = oField.hasFormula
                    '如果是隐藏字段，并且是强制用户输入（自由格式保存时），则将其设置为不强制自动填写。
                    '20050601 单据类字段等有和数据库字典不一致的情况，NotNull属性的初值取数据库字典的配置。
                    oFld.notNull = Me.fldIsNotNull_(.Fields.Item(i), fldsHasAuth, fldIdsHasAutoIdBeforeSave)

                    oFld.notNullPrompt = oField.Prompt
                    oFld.linkType = oField.linkType
                    oFld.linkRtId = oField.linkRtId
                    oFld.linkRtName = oField.linkRtName
                    oFld.linkUrl = oField.linkUrl
                    oFld.linkPara = oField.linkPara
                    oFld.linkEditMode = oField.linkEditMode

                    oFld.TreeSeparateFill = oField.treeSeparateFill

                    oFld.StdId = oField.stdId
                    oFld.StdType = oField.stdType
                    oFld.StdFilter = oField.stdFilter
                    oFld.StdFilterSpec = oField.stdFilterSpec
                    oFld.StdMia = oField.StdMia

                    oFld.ListFill = oField.ListFill
                    oFld.NoClear = oField.NoClear

                    oFld.isMerge = oField.isMerge
                    oFld.multiSelList = oField.multiSelList
                    oFld.m_oFldStdList = oField.FldStdList
                    '附加处理条件
                    oFld.opCondSpec = oField.OpCondSpec

                    oFld.isUrl = oField.IsUrl
                    oFld.InputFingerPrint = oField.InputFingerPrint
                    oFld.RtnTypeOnFpMatched = oField.RtnTypeOnFpMatched
                    oFld.RtnOnFpMatched = oField.RtnOnFpMatched
                    oFld.RtnOnFpMatchFail = oField.RtnOnFpMatchFail
                    oFld.ScopeOfFpMatch = oField.ScopeOfFpMatch
                    oFld.RtfIdForFpMatch = oField.RtfIdForFpMatch
                    oFld.FldMeanForFpMatch = oField.FldMeanForFpMatch

                    oFld.stdName = oField.stdName
                    oFld.stdObject = Nothing
                    oFld.l = oField.l
                    oFld.sheetId = oField.SheetId
                    ' rng0 and rng start equal; only rng is meant to change as the table grows.
                    oFld.rng0.setRng(oField.Rf, oField.Cf, oField.Rt, oField.Ct, oField.SheetId)
                    oFld.rng.setRng(oField.Rf, oField.Cf, oField.Rt, oField.Ct, oField.SheetId)

                    ' A 0 bound means not yet set. The start bounds take the minimum and the end
                    ' bounds the maximum, so fields on rows 3..3 and 5..7 give rf=3 and rt=7. With
                    ' no matching field, all four stay 0.
                    If rf = 0 Or (oField.Rf < rf) Then rf = oField.Rf
                    If cf = 0 Or (oField.Cf < cf) Then cf = oField.Cf
                    If (oField.Rt > rt) Then rt = oField.Rt
                    If (oField.Ct > ct) Then ct = oField.Ct

                    xlTab.addFld(oFld)
                    PubWeb.f_appItemToList(oFld.LocalName, fldIds, ",")

                End If
            Next

            ' A comma-separated list of the F-prefixed local names, in field order.
            xlTab.fldsList = fldIds

            '2008-09-16 记录字段组初始的rng0.sheetId
            xlTab.rng0.setRng(rf, cf, rt, ct, xlTab.SheetId)
            xlTab.rng.setRng(rf, cf, rt, ct, xlTab.SheetId)
            ' A list holds one record. Horizontal counts rows, so rows 3..7 give 5; Vertical
            ' counts columns. Any other style leaves RecNum0 as it was.
            If xlTab.Style = CESEnum_TabStyle.eList Then
                xlTab.RecNum0 = 1
            ElseIf xlTab.Style = CESEnum_TabStyle.Horizontal Then
                xlTab.RecNum0 = rt - rf + 1
            ElseIf xlTab.Style = CESEnum_TabStyle.Vertical Then
                xlTab.RecNum0 = ct - cf + 1
            End If
            xlTab.RecNum = xlTab.RecNum0

        End With
    End Sub
    '列名强制自动填充。
    ' 该列非空类型并且不是自增长标识列,
    ' 说明：
    '   自由格式时，不将一般字段设置为“强制自动填”，而将fldsHasAuth所表示的字段设置为非空类型，并且强制自动填充。
    Private Function fldIsNotNull_(ByRef f As ESxlField, ByVal fldsHasAuth As String, ByVal fldIdsHasAutoIdBeforeSave As String) As Boolean
        ' A field must be filled only when it is NotNull and not an identity. It is released when
        ' listed in fldIdsHasAutoIdBeforeSave, or when fldsHasAuth is not "*" and does not list
        ' it. For example, NotNull with fldsHasAuth "3,5" keeps field 5 required but releases
        ' field 4.
        fldIsNotNull_ = f.NotNull And Not f.IsIdentity
        If fldIsNotNull_ AndAlso PubWeb.f_itemExists(f.Id, fldIdsHasAutoIdBeforeSave, ",") Then fldIsNotNull_ = False
        If fldIsNotNull_ AndAlso fldsHasAuth <> "*" AndAlso Not PubWeb.f_itemExists(f.Id, fldsHasAuth, ",") Then fldIsNotNull_ = False
    End Function
#End Region
#End Region
#Region "xls_2_localDb"
    Public Function xl_2_localDb() As Boolean
        On Error GoTo errH

        Dim iTab As Integer
        Dim iC As Integer

        Dim oXlTab As xlTable

        iC = m_oTabs.Count
        ' With no tables, it returns False without opening a transaction.
        If iC = 0 Then
            Exit Function
        Else

            m_oDba.BeginTrans()


            For iTab = 1 To iC
                oXlTab = m_oTabs.item(iTab)
                ' List tables use xl_2_localDb_1; every other style uses xl_2_localDb_nx.
                If oXlTab.Style = CESEnum_TabStyle.eList Then
                    ' The first failing table rolls back everything written so far, and the
                    ' function returns its default False.
                    If Not xl_2_localDb_1(oXlTab) Then m_oDba.RollbackTrans() : Exit Function

                Else
                    '将已刷新的纵、横向数据表数据置为原样。 一般情况下，qry中并没有要求插入空行，而是导出时负责空行的添加
                    If Not Me.xl_2_localDb_nx(oXlTab, "", False, Nothing, False) Then m_oDba.RollbackTrans() : Exit Function
                End If
            Next
            m_oDba.CommitTrans()
            ' Runs only after a successful commit.
            case_clearObject()
            xl_2_localDb = True
        End If
errExit:
        Exit Function
errH:
        xl_2_localDb = False
        PubWeb.assignErr(m_err, Err.Number, Err.Description, "xl_2_localDb")
        ' InTrans guards the rollback, since the error may come before BeginTrans or after
        ' CommitTrans.
        If m_oDba.InTrans Then m_oDba.RollbackTrans()
        Resume errExit

    End Function

#End Region

End Class
