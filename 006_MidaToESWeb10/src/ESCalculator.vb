' Recalculates formula cells described in an XML template against an in-memory grid of cell
' values. The getNeedCalCellsBy* methods start from changed cells, find formula ranges whose
' parameter ranges cover them, and recurse to gather dependent formula cells. Each one is stored
' under its joinId key with a depth value. doCalculate sorts those cells by depth and runs
' Calculate on each. Calculate substitutes parameter values into the formula text, evaluates it
' with the ESCal10 calculator and writes v/txt back into moArrV, so cells computed later read the
' fresh values. getResultRng and getParamsRng map between a formula range and its sliding
' parameter range, and every method relies on the XML nodes the constructor selects.
Imports System.Xml
Imports MidaTo.ESWeb10.PubWeb

Public Class ESCalculator

       Private moFormat As ESFormat
       Private moIfFormat As ESFormat
       ''' <summary>
       ''' Grid of cell values indexed as moArrV(sheet - 1)(row)(column); each cell is a Hashtable
       ''' read for "v", "mc", "mr" and "fid" and updated with "v" and "txt" by Calculate.
       ''' </summary>
       Private moArrV As ArrayList
       Private moTpRoot As XmlElement
       Private moFsRoot As XmlElement '公式集
       Private moTsRoot As XmlElement '表格结构下的公式集  fs是公式集 ts是表格结构和公式集的集合
       Private moFcsAllRoot As XmlElement '条件集
       Private moDvsAllRoot As XmlElement
       Private moOptions As XmlElement
       Private m_bDontDisplayZeros As Boolean
       ''' <summary>
       ''' Per-sheet entries indexed by sheet - 1; doCalculate reads each entry's "isHide" item to
       ''' decide whether a result is pushed.
       ''' </summary>
       Private m_oSheetInfo As ArrayList

       Public Sub New(ByRef tpRoot As XmlElement, ByRef arrV As ArrayList, ByRef oESFormat As ESFormat, ByRef oIfESFormat As ESFormat, ByVal sheetInfo As ArrayList)
           moArrV = arrV
           moFormat = oESFormat
           moIfFormat = oIfESFormat
           moTpRoot = tpRoot
           ' The fs node holds fm formula entries; each fm has rcs/rc formula-cell ranges and pas
           ' parameters, and each rc has pc parameter ranges (see Calculate and
           ' getNeedCalCellsByParam).
           moFsRoot = tpRoot.SelectSingleNode("WebContent/fs")
           moTsRoot = tpRoot.SelectSingleNode("ts")
           moFcsAllRoot = tpRoot.SelectSingleNode("WebContent/fcsall")
           moDvsAllRoot = tpRoot.SelectSingleNode("WebContent/dvsall")
           moOptions = tpRoot.SelectSingleNode("WebContent/options")
           ' Computed once here for doCalculate; Calculate re-reads the same option on each call
           ' instead of using this flag.
           m_bDontDisplayZeros = (GetWorkBookOptions(moOptions, "view/window", "DisplayZeros") = "False")
           m_oSheetInfo = sheetInfo
       End Sub
       ''' <summary> 
       ''' 1、设置计算的相关信息
       ''' 2、计算实现
       ''' </summary>
       ''' <param name="hCells"></param>
       ''' <param name="arrResult"></param>
       ''' 修改计算的时候结果数组传入时可能为NULL 其本意是直接在NULL数据上更新 什么都不做 v1.2修改
       Public Sub doCalculate(ByVal hCells As Hashtable, ByRef arrResult As System.Collections.Hashtable)
           ' An empty set returns at once; otherwise the arrays below are sized to the exact
           ' count, so the loop fills every slot.
           If hCells.Count = 0 Then Exit Sub
           Dim i, c As Integer, r As Integer, sheet As Integer '参与计算公式每个对象包含的单元格信息

           '对检测到的依赖单元格按照重新排序
           Dim arriCalCells() As Integer '存放需要重新计算的单元格信息（和sKeys对应）
           Dim arrKeys() As String '存放需要重新计算的单元格信息（和iCells对应）
           ReDim arriCalCells(hCells.Count - 1)
           ReDim arrKeys(hCells.Count - 1)
           Dim hIt As System.Collections.IEnumerator = hCells.GetEnumerator
           i = 0
           Dim oItem As Object
           While (hIt.MoveNext)
               oItem = hIt.Current
               ' Values are the depths produced by getFormulaDeep, and keys are cell ids in joinId
               ' form.
               arriCalCells(i) = CInt(oItem.value)
               arrKeys(i) = CStr(oItem.key)
               i += 1
           End While

           '计算的顺序会影响呗依赖的单元格的获取，修改的地方比较多，暂改为每次获取计算的时候按照计算顺序对参与计算的单元格排序 v1.2修改
           Array.Sort(arriCalCells, arrKeys)
           Dim s As String
           Dim key As String = ""
           Dim v As String = ""

           hIt = arrKeys.GetEnumerator
           While (hIt.MoveNext)
               s = CStr(hIt.Current)
               parseId(s, sheet, r, c)

               ' Calculate's fourth and fifth parameters are the value and the display text, so
               ' here key receives the computed value and v receives the text.
               Calculate(sheet, r, c, key, v)
               '隐藏行的问题
               If arrResult IsNot Nothing AndAlso Not (m_oSheetInfo.Item(sheet - 1).Item("isHide")) Then
                   '按单元格赋值
                   If m_bDontDisplayZeros = True AndAlso IsNumeric(key) = True AndAlso CDbl(key) = 0 Then v = ""
                   PushV(arrResult, sheet - 1, r, c, key, v)
               End If

           End While

       End Sub
       ''' <summary>
       ''' 获取某单元格所在区域的条件ID
       ''' </summary>
       ''' <param name="fcsAllNode"></param>
       ''' <param name="sh"></param>
       ''' <param name="r"></param>
       ''' <param name="c"></param>
       ''' <param name="hResult"></param>

       Sub getFmtConditionByParam(ByVal fcsAllNode As XmlElement, ByVal sh As Integer, ByVal r As Integer, ByVal c As Integer, ByRef hResult As Hashtable)
           Dim oFcs, oTmpFcs, pcNode As XmlElement
           Dim nodes As XmlNodeList
           Dim i, j, tmpSh, r1, r2, c1, c2 As Integer
           Dim strPath, key As String

           '本行是一个公式
           nodes = fcsAllNode.SelectNodes("fcs[fc[@type=1 and ../rng/@sh=" & sh & " and ../rng/@r1<=" & r & " and ../rng/@r2>=" & r & " and ../rng/@c1<=" & c & " and ../rng/@c2>=" & c & "]]")
           For Each oFcs In nodes
               key = joinId(sh, r, c)
               If hResult.ContainsKey(key) = False Then hResult.Add(key, oFcs)
           Next

           ' Second pass: a pc matches when the cell lies in its base rectangle, or in the
           ' rectangle stretched down to r2_n or right to c2_n.
           strPath = "fcs/fc/fm/pc[@sh='" & sh & "' and ("
           strPath &= "(@r1<=" & r.ToString & " and @r2>=" & r.ToString & " and @c1<=" & c.ToString & " and @c2>=" & c.ToString & ")"
           strPath &= " or (@r1<=" & r.ToString & " and @r2_n>=" & r.ToString & " and @c1<=" & c.ToString & " and @c2>=" & c.ToString & ")"
           strPath &= " or (@r1<=" & r.ToString & " and @r2>=" & r.ToString & " and @c1<=" & c.ToString & " and @c2_n>=" & c.ToString & ")"
           strPath &= ")]"
           nodes = fcsAllNode.SelectNodes(strPath)
           For Each pcNode In nodes
               'get Fc
               oFcs = pcNode.ParentNode.ParentNode.ParentNode
               oTmpFcs = oFcs.SelectSingleNode("rng")
               ' A multi-cell rng is narrowed by getResultRng to the rows/columns that depend on
               ' (r,c); each of those cells is added. A single-cell rng adds just that cell.
               If CLng(oTmpFcs.GetAttribute("r2")) > CLng(oTmpFcs.GetAttribute("r1")) _
               Or CLng(oTmpFcs.GetAttribute("c2")) > CLng(oTmpFcs.GetAttribute("c1")) Then
                   tmpSh = CInt(oTmpFcs.GetAttribute("sh"))
                   getResultRng(pcNode, oTmpFcs, r, c, r1, c1, r2, c2)
                   For i = r1 To r2
                       For j = c1 To c2
                           key = joinId(tmpSh, i, j)
                           If hResult.ContainsKey(key) = False Then
                               hResult.Add(key, oFcs)
                           End If
                       Next
                   Next
               Else
                   key = joinId(CInt(oTmpFcs.GetAttribute("sh")), CLng(oTmpFcs.GetAttribute("r1")), CLng(oTmpFcs.GetAttribute("c1")))
                   If hResult.ContainsKey(key) = False Then hResult.Add(key, oFcs)
               End If
           Next
       End Sub
       ''' <summary>
       ''' 该函数主要用于后台计算的时候：
       '''     表格隐藏，但是引用的数据可能从其他表获取，所以先从检测，再计算的逻辑无法使用，所以采用先计算，再检查被依赖的情况，解决由此产生的问题
       ''' 
       ''' </summary>
       ''' <param name="fldIds"></param>
       ''' <param name="hFormulaCells"></param>
       ''' <remarks></remarks>
       Sub getNeedCalCellsByFlds(ByVal fldIds As String, ByRef hFormulaCells As Hashtable)
           Dim nodes As XmlNodeList
           Dim fNode As XmlElement
           Dim c, r, sh, r1, c1, r2, c2 As Integer
           ' Single quotes are removed and both sides are wrapped in commas for exact id matching.
           ' Example: fldIds "3,12" gives ",3,12,", which contains ",12," but not ",1,".
           nodes = moTsRoot.SelectNodes("t/f[contains('," & Replace(fldIds, "'", "") & ",',concat(',',@i,','))]")
           For Each fNode In nodes
               sh = CInt(fNode.GetAttribute("sh"))
               r1 = CInt(fNode.GetAttribute("r1"))
               c1 = CInt(fNode.GetAttribute("c1"))
               r2 = CInt(fNode.GetAttribute("r2"))
               c2 = CInt(fNode.GetAttribute("c2"))
               ' Every cell of each matching field rectangle is treated as changed and its
               ' dependants are collected.
               For r = r1 To r2
                   For c = c1 To c2
                       getNeedCalCellsByParam(sh, r, c, hFormulaCells)
                   Next
               Next
           Next
       End Sub
       ''' <summary>
       ''' 获取给定参数集合的需调整的单元格集合：其中引用的参数集合必须包含关联表和单元格ID
       ''' </summary>
       ''' <param name="arrParam"></param>
       ''' <param name="hFormulaCells"></param>
       ''' <remarks></remarks>
       Sub getNeedCalCellsByArrParam(ByRef arrParam As ArrayList, ByRef hFormulaCells As Hashtable)
           Dim hRc As Hashtable
           Dim sh, r, c As Integer
           For Each hRc In arrParam
               ' Entries carry a 0-based sheet index in "t", while the lookup uses 1-based sheet
               ' numbers.
               sh = CInt(hRc.Item("t") + 1)
               r = CInt(hRc.Item("r"))
               c = CInt(hRc.Item("c"))
               getNeedCalCellsByParam(sh, r, c, hFormulaCells)
           Next
       End Sub

       ''' <summary>
       ''' 通过给定一个单元格位置，获取需要调整的单元格集合
       ''' </summary>
       ''' <param name="sh"></param>
       ''' <param name="r"></param>
       ''' <param name="c"></param>
       ''' <param name="hFormulaCells"></param>
       Sub getNeedCalCellsByParam(ByVal sh As Integer, ByVal r As Integer, ByVal c As Integer, ByRef hFormulaCells As Hashtable)
           'v1.2_acc解决直接引用和非直接引用的合并
           Dim nodes As XmlNodeList
           Dim oRcNode, oPcNode As XmlElement
           Dim strPath, key As String
           Dim i, j, shtmp, r1tmp, c1tmp, r2tmp, c2tmp As Integer
           ' With no formulas defined there is nothing that can depend on the cell.
           If moFsRoot.ChildNodes.Count = 0 Then Exit Sub
           strPath = ""
           ' Finds parameter ranges (pc) covering the cell, including the part reachable through
           ' the r2_n/c2_n extensions used for sliding ranges.
           strPath = "fm/rcs/rc/pc[@sh='" & sh & "' and ("
           strPath &= "(@r1<=" & r.ToString & " and @r2>=" & r.ToString & " and @c1<=" & c.ToString & " and @c2>=" & c.ToString & ")"
           strPath &= " or (@r1<=" & r.ToString & " and @r2_n>=" & r.ToString & " and @c1<=" & c.ToString & " and @c2>=" & c.ToString & ")"
           strPath &= " or (@r1<=" & r.ToString & " and @r2>=" & r.ToString & " and @c1<=" & c.ToString & " and @c2_n>=" & c.ToString & ")"
           strPath &= ")]"
           nodes = moFsRoot.SelectNodes(strPath)
           For Each oPcNode In nodes
               ' The parent rc is the range of cells holding the formula that reads this
               ' parameter.
               oRcNode = oPcNode.ParentNode
               shtmp = CInt(oRcNode.GetAttribute("sh"))
               '公式映射期间单元格删除的时候，有公式单元格需要加入更新列表的时候，没有r2属性，未处理
               If CLng(IIf(oRcNode.HasAttribute("r2"), oRcNode.GetAttribute("r2"), 0)) > CLng(oRcNode.GetAttribute("r1")) _
               Or CLng(oRcNode.GetAttribute("c2")) > CLng(oRcNode.GetAttribute("c1")) Then
                   getResultRng(oPcNode, oRcNode, r, c, r1tmp, c1tmp, r2tmp, c2tmp) '获取实际计算单元格的范围
                   For i = r1tmp To r2tmp
                       For j = c1tmp To c2tmp
                           key = joinId(shtmp, i, j)
                           If Not hFormulaCells.ContainsKey(key) Then
                               ' The stored value is the formula depth used by doCalculate for
                               ' ordering. The recursive call then adds formulas that read this
                               ' formula cell. Because already-present keys are skipped, each cell
                               ' is visited once and circular references cannot recurse forever.
                               hFormulaCells.Add(key, getFormulaDeep(i, j, oRcNode))
                               getNeedCalCellsByParam(shtmp, i, j, hFormulaCells) '存在引用对应的单元格合并时，可能还会存在级连被合并的情况 v1.2增加
                           End If
                       Next
                   Next
               Else
                   ' Single-cell formula: only the rc's top-left cell depends on the changed cell.
                   r1tmp = oRcNode.GetAttribute("r1")
                   c1tmp = oRcNode.GetAttribute("c1")
                   key = joinId(shtmp, r1tmp, c1tmp)
                   If Not hFormulaCells.ContainsKey(key) Then
                       hFormulaCells.Add(key, getFormulaDeep(r1tmp, c1tmp, oRcNode))
                       getNeedCalCellsByParam(shtmp, r1tmp, c1tmp, hFormulaCells) '存在引用对应的单元格合并时，可能还会存在级连被合并的情况 v1.2增加
                   End If
               End If
           Next
       End Sub

       '根据公式orc以及关联cell的范围pc内该取的范围
       '这里移动后的位置需要使用如下方法重新确定
       Sub getResultRng(ByVal pcNode As XmlElement, ByVal rcNode As XmlElement, _
           ByVal r As Integer, ByVal c As Integer, ByRef r1 As Integer, ByRef c1 As Integer, ByRef r2 As Integer, ByRef c2 As Integer)
           Dim i As Integer
           Dim iStart, iEnd As Integer
           ' Starts with the whole formula range; the row and column passes below may narrow it to
           ' the part that actually reads cell (r,c).
           r1 = CInt(rcNode.GetAttribute("r1"))
           r2 = CInt(rcNode.GetAttribute("r2"))
           c1 = CInt(rcNode.GetAttribute("c1"))
           c2 = CInt(rcNode.GetAttribute("c2"))
           ' Row narrowing applies only when the formula spans several rows and its parameter
           ' slides, i.e. r1 < r1_n and r2 < r2_n.
           If CLng(IIf(rcNode.HasAttribute("r2"), rcNode.GetAttribute("r2"), 0)) > CLng(rcNode.GetAttribute("r1")) Then
               '如果检测到的值在需参数的可能改变的单元格区域内
               If Not (pcNode.Attributes.GetNamedItem("r1_n") Is Nothing) _
                   AndAlso (CLng(pcNode.GetAttribute("r1")) < CLng(pcNode.GetAttribute("r1_n")) _
                   And CLng(IIf(pcNode.HasAttribute("r2"), pcNode.GetAttribute("r2"), 0)) < CLng(pcNode.GetAttribute("r2_n"))) Then
                   iStart = -1
                   iEnd = -1
                   ' Offset i moves the parameter window [pc.r1+i, pc.r2+i]. The loop finds the
                   ' first and last consecutive offsets whose window contains r. Example: pc rows
                   ' 2..4 sliding to 5..7 with r=4 gives iStart=0 and iEnd=2, so with rc.r1=10 the
                   ' result is rows 10..12.
                   For i = 0 To CDbl(pcNode.GetAttribute("r1_n")) - CDbl(pcNode.GetAttribute("r1"))
                       If (CDbl(pcNode.GetAttribute("r1")) + i <= r And _
                           r <= IIf(pcNode.HasAttribute("r2"), pcNode.GetAttribute("r2"), 0) + i) Then
                           If iStart = -1 Then
                               iStart = i
                               Continue For
                           End If
                       Else
                           If iStart <> -1 Then
                               iEnd = i - 1 '这里可能会存在问题，公式右跨的时候，表格右边如果有问题，则间距不够
                               Exit For
                           End If
                       End If
                   Next
                   ' When the run of matches reaches the last offset, the loop ends with i one
                   ' past it, so iEnd = i - 1 is the final offset. Example: r=7 in the case above
                   ' yields offset 3 only.
                   If Not iStart = -1 And iEnd = -1 Then iEnd = i - 1
                   ' If no window contains the cell, both offsets fall back to 0, leaving just the
                   ' first formula row or column.
                   If iStart = -1 Then iStart = 0
                   If iEnd = -1 Then iEnd = 0
                   r1 = CDbl(rcNode.GetAttribute("r1")) + iStart
                   r2 = CDbl(rcNode.GetAttribute("r1")) + iEnd
               End If
           End If
           ' Same sliding-window search for columns, using c1_n/c2_n and the formula's c1.
           If (CLng(rcNode.GetAttribute("c2")) > CLng(rcNode.GetAttribute("c1"))) Then
               If Not (pcNode.Attributes.GetNamedItem("c1_n") Is Nothing) _
                   AndAlso (CLng(pcNode.GetAttribute("c1")) < CLng(pcNode.GetAttribute("c1_n")) _
                   And CLng(pcNode.GetAttribute("c2")) < CLng(pcNode.GetAttribute("c2_n"))) Then
                   iStart = -1
                   iEnd = -1
                   For i = 0 To CDbl(pcNode.GetAttribute("c1_n")) - CDbl(pcNode.GetAttribute("c1"))
                       If CDbl(pcNode.GetAttribute("c1")) + i <= c And c <= CDbl(pcNode.GetAttribute("c2")) + i Then
                           If iStart = -1 Then
                               iStart = i
                               Continue For
                           End If
                       Else
                           If iStart <> -1 Then
                               iEnd = i - 1
                               Exit For
                           End If
                       End If
                   Next
                   If Not iStart = -1 And iEnd = -1 Then iEnd = i - 1
                   If iStart = -1 Then iStart = 0
                   If iEnd = -1 Then iEnd = 0
                   c1 = CDbl(rcNode.GetAttribute("c1")) + iStart
                   c2 = CDbl(rcNode.GetAttribute("c1")) + iEnd
               End If
           End If
           ' Clamps so callers' For loops always cover at least one row and one column.
           If r2 < r1 Then r2 = r1
           If c2 < c1 Then c2 = c1
       End Sub


       ''' <summary>
       ''' The inverse of getResultRng: given formula cell (r,c), it returns the parameter range
       ''' that cell reads. The ByRef flags tell the caller that a range was shifted, so Calculate
       ''' bounds-checks it.
       ''' </summary>
       Sub getParamsRng(ByVal rcNode As XmlElement, ByVal pcNode As XmlElement, _
           ByVal r As Integer, ByVal c As Integer, ByRef r1 As Integer, ByRef c1 As Integer, ByRef r2 As Integer, ByRef c2 As Integer, _
           Optional ByRef formulaIsMergedR As Boolean = False, _
           Optional ByRef formulaIsMergedC As Boolean = False)
           Dim bIsMoved As Boolean = False
           '默认为rc的范围，后面判断如果存在移动单元格的情况下，则修改引用部分的范围
           r1 = IIf(pcNode.GetAttribute("r1"), pcNode.GetAttribute("r1"), 0)
           c1 = IIf(pcNode.GetAttribute("c1"), pcNode.GetAttribute("c1"), 0)
           r2 = IIf(pcNode.HasAttribute("r2"), pcNode.GetAttribute("r2"), 0)
           c2 = IIf(pcNode.GetAttribute("c2"), pcNode.GetAttribute("c2"), 0)

           '判断第一种情况：ORC的单元格为区域，但是pc的范围也为区域   (需修改)
           If (CLng(IIf(rcNode.HasAttribute("r2"), rcNode.GetAttribute("r2"), 0)) > CLng(rcNode.GetAttribute("r1"))) _
               AndAlso Not pcNode.Attributes.GetNamedItem("r1_n") Is Nothing Then
               If CLng(pcNode.GetAttribute("r1")) < CLng(pcNode.GetAttribute("r1_n")) Then
                   r1 = CDbl(pcNode.GetAttribute("r1")) + r - CDbl(rcNode.GetAttribute("r1"))
                   formulaIsMergedR = True
               End If
               If CLng(IIf(pcNode.HasAttribute("r2"), pcNode.GetAttribute("r2"), 0)) < CLng(pcNode.GetAttribute("r2_n")) Then
                   r2 = IIf(pcNode.HasAttribute("r2"), pcNode.GetAttribute("r2"), 0) + r - rcNode.GetAttribute("r1")
                   formulaIsMergedR = True
               End If
           End If
           ' Columns shift the same way, by c - rc.c1.
           If (CLng(rcNode.GetAttribute("c2")) > CLng(rcNode.GetAttribute("c1"))) _
           AndAlso Not pcNode.Attributes.GetNamedItem("c1_n") Is Nothing Then
               If CLng(pcNode.GetAttribute("c1")) < CLng(pcNode.GetAttribute("c1_n")) Then
                   c1 = CDbl(pcNode.GetAttribute("c1")) + c - CDbl(rcNode.GetAttribute("c1"))
                   formulaIsMergedC = True
               End If
               If CLng(pcNode.GetAttribute("c2")) < CLng(pcNode.GetAttribute("c2_n")) Then
                   c2 = CDbl(pcNode.GetAttribute("c2")) + c - CDbl(rcNode.GetAttribute("c1"))
                   formulaIsMergedC = True
               End If
           End If
           If r2 < r1 Then r2 = r1
           If c2 < c1 Then c2 = c1
       End Sub
       ''' <summary>
       ''' 默认获取某单元格的公式层次为0
       ''' 除非是区域范围的，才需要计算层次
       ''' </summary>
       ''' <param name="r"></param>
       ''' <param name="c"></param>
       ''' <param name="rcNode"></param>
       ''' <returns></returns>
       Public Shared Function getFormulaDeep(ByVal r As Integer, ByVal c As Integer, ByVal rcNode As XmlElement) As Integer
           ' Depth is the rc's base "deep" plus step times the cell's offset within a multi-row or
           ' multi-column range. Example: deep=3, step=1, rc.r1=10 and r=12 give 5. A missing step
           ' adds nothing.
           Dim deep As Integer = IIf(rcNode.HasAttribute("deep"), rcNode.GetAttribute("deep"), 0)
           Dim iStep As Integer = 0
           If (CLng(IIf(rcNode.HasAttribute("r2"), rcNode.GetAttribute("r2"), 0)) > CLng(rcNode.GetAttribute("r1"))) Then
               If rcNode.Attributes.GetNamedItem("step") IsNot Nothing Then
                   iStep = rcNode.GetAttribute("step")
               Else
                   iStep = 0
               End If
               deep += (r - CDbl(rcNode.GetAttribute("r1"))) * iStep
           End If
           If (CLng(rcNode.GetAttribute("c2")) > CLng(rcNode.GetAttribute("c1"))) Then
               If rcNode.Attributes.GetNamedItem("step") IsNot Nothing Then
                   iStep = rcNode.GetAttribute("step")
               Else
                   iStep = 0
               End If
               deep += (c - CDbl(rcNode.GetAttribute("c1"))) * iStep
           End If
           Return deep
       End Function

       ''' <summary>
       ''' 具体计算实现
       ''' v1.2 
       ''' 重新设计替换逻辑，重新获取表达式进行先要全部替换，再计算，修复自定义函数的时候由于第一次替换后表达式不正确的问题
       ''' 解决过多的string操作（比如string类型为不可变，所以有很多对象生成和销毁，无论CPU还是内存都会影响性能）
       ''' </summary>
       ''' <param name="Sheet"></param>
       ''' <param name="r"></param>
       ''' <param name="c"></param>
       ''' <param name="v"></param>
       ''' <param name="txt"></param>
       ''' <remarks></remarks>
       Private Sub Calculate(ByVal Sheet As String, _
                               ByVal r As Integer, _
                               ByVal c As Integer, _
                               ByRef v As String, _
                               ByRef txt As String, _
                               Optional ByVal rm As System.Resources.ResourceManager = Nothing)

           Dim arrSheet, arrRow As ArrayList
           Dim isStr, iSheet, ivR, icC, ipC, ipR, iMaxR, iMaxC As Integer '单元格类型
           Dim r1, c1, bk As Integer
           Dim opt As String
           Dim formulaNode, fsNode, pcNode, ptsNode As XmlElement
           Dim hPc As Hashtable
           Dim formulaStr, sNew, sValue, sHandlerTxt As String
           Dim bIsDate, isNeedStrsHand, formulaIsMergedR, formulaIsMergedC As Boolean

           Dim oESCal As ESCal10.Calculator

           isStr = 0
           bk = 0

           '获取表格日期-日期格式的转换样式
           ptsNode = moTsRoot.SelectSingleNode("t/f[@sh='" & Sheet & "' and @r1<=" & r & " and @r2>=" & r & " and @c1<=" & c & " and @c2>=" & c & "]")
           If ptsNode IsNot Nothing Then bk = CInt(ptsNode.GetAttribute("bt"))

           '获取公式节点
           formulaNode = moFsRoot.SelectSingleNode("fm/rcs/rc[@sh='" & Sheet.ToString & "' and @r1<=" & r.ToString & " and @r2>=" & r.ToString & " and @c1<=" & c.ToString & " and @c2>=" & c.ToString & "]")
           ' A cell with no covering rc has no formula; the value and the text are cleared and
           ' nothing is written to moArrV.
           If formulaNode Is Nothing Then v = "" : txt = "" : Exit Sub
           '公式内容
           fsNode = formulaNode.ParentNode.ParentNode
           formulaStr = fsNode.SelectSingleNode("txt1").InnerText


           '获取公式中参数节点集合
           '所有参加计算的参数
           ptsNode = fsNode.SelectSingleNode("pas")
           ' Each parameter's inner text is the placeholder that is replaced in formulaStr by the
           ' values of its cell range, joined with commas.
           For Each pNode As XmlElement In ptsNode.ChildNodes
               'v1.2
               sNew = pNode.InnerText

               'v1.2 去掉重复的解析相关代码
               iSheet = CInt(pNode.GetAttribute("sh"))

               ' The pc with the same i as the parameter gives that parameter's range for this
               ' formula range.
               pcNode = formulaNode.SelectSingleNode("pc[@i=" & pNode.GetAttribute("i") & "]")
               formulaIsMergedR = False : formulaIsMergedC = False
               getParamsRng(formulaNode, pcNode, r, c, ipR, ipC, ivR, icC, formulaIsMergedR, formulaIsMergedC)

               '如果表指向的为流水表
               '获取参数的范围：行列范围（表、流水、普通）
               If iSheet <> 0 Then
                   arrSheet = moArrV(iSheet - 1)
                   '当参数区域连续并且发生了合并的情况下，必须判断区域的范围是否超出了数组中允许的范围不能超过数组范围
                   If formulaIsMergedR = True Then
                       iMaxR = arrSheet.Count - 1
                       If ipR > iMaxR Or ivR > iMaxR Then
                           ipR = CInt(pcNode.GetAttribute("r1"))
                           ivR = CInt(pcNode.GetAttribute("r2"))
                       End If
                   End If
                   If formulaIsMergedC = True Then
                       iMaxC = CType(arrSheet.Item(ipR), ArrayList).Count - 1
                       If ipC > iMaxC Or icC > iMaxC Then
                           ipC = CInt(pcNode.GetAttribute("c1"))
                           icC = CInt(pcNode.GetAttribute("c2"))
                       End If
                   End If
                   sValue = ""
                   '对阵列的值进行处理，将阵列的值连接进行更新
                   For r1 = ipR To ivR
                       arrRow = CType(arrSheet.Item(r1), ArrayList)
                       For c1 = ipC To icC
                           hPc = CType(arrRow.Item(c1), Hashtable)
                           'v1.2 获取表达式中参数的类型 - 必须根据当前参数实际的值基础上计算，不能直接按照获取的类型进行计算（时间最好按照标准的时间格式不用其他数值进行替换）
                           sHandlerTxt = CStr(hPc.Item("v"))
                           bIsDate = False : isNeedStrsHand = False
                           ' The cell's bt type from the ts structure (0 when no field covers it)
                           ' decides how the value is written into the formula text.
                           isStr = isString(iSheet, r1, c1, moTsRoot)

                           'debug 必须计算默认值 08-5-31
                           'debug 解决引用的值在参数列表没有该参数，在参数集合中也不包含该参数，导致参数集合的值的值在计算的时候 null的问题 9-21
                           '这里必须要重新限制一下，计算的时候还是必须根据对应参数的类型是日期、数字等
                           If isStr = 1 Then
                               ' Type 1: numbers are normalised, with negatives parenthesised
                               ' (e.g. "-2" becomes "(-2)"); any other non-empty text becomes 0.
                               If IsNumeric(sHandlerTxt) Then
                                   sHandlerTxt = CDbl(sHandlerTxt).ToString()
                                   If CDbl(sHandlerTxt) < 0 Then sHandlerTxt = "(" & sHandlerTxt & ")"
                               Else
                                   If sHandlerTxt <> "" Then sHandlerTxt = 0
                               End If
                               ' Keeps comparisons in the formula valid: an empty value compared
                               ' with =0 becomes 0, and a 0 compared with ="" becomes an empty
                               ' string literal.
                               If InStr(formulaStr, sNew & "=0") > 0 AndAlso sHandlerTxt = "" Then sHandlerTxt = 0
                               If InStr(formulaStr, sNew & "=""""") > 0 Then
                                   If sHandlerTxt = "0" Then sHandlerTxt = """"""
                               End If

                               'debug end
                           ElseIf isStr = 0 Then
                               ' Type 0: one pair of enclosing parentheses is stripped first, so a
                               ' value already stored as "(-2)" parses as a number again.
                               If sHandlerTxt IsNot Nothing AndAlso sHandlerTxt.Length > 2 AndAlso sHandlerTxt.Substring(0, 1) = "(" AndAlso sHandlerTxt.Substring(sHandlerTxt.Length - 1, 1) = ")" Then
                                   sHandlerTxt = sHandlerTxt.Substring(1, sHandlerTxt.Length - 2)
                               End If
                               If IsNumeric(sHandlerTxt) Then
                                   sHandlerTxt = CDbl(sHandlerTxt).ToString()
                                   If CDbl(sHandlerTxt) < 0 Then sHandlerTxt = "(" & sHandlerTxt & ")"
                               ElseIf IsDate(sHandlerTxt) Then
                                   sHandlerTxt = "#" & sHandlerTxt & "#"
                               Else
                                   If sHandlerTxt <> "" Then sHandlerTxt = """" & sHandlerTxt & """"
                               End If
                           ElseIf IsDate(sHandlerTxt) Then
                               If isStr = 3 Then
                                   bIsDate = True
                               Else
                                   If sHandlerTxt.Length >= 8 Then
                                       bIsDate = True
                                   Else
                                       isNeedStrsHand = True
                                   End If
                               End If
                           ElseIf sHandlerTxt <> "" Then
                               isNeedStrsHand = True
                           End If

                           '按值替换公式中的参数，同时处理是日期的值，但是日期格式的包括字符型，所以必须做处理
                           If bIsDate = True Then
                               sHandlerTxt = "#" & sHandlerTxt & "#"
                           ElseIf isNeedStrsHand = True Then
                               sHandlerTxt = """" & instead(sHandlerTxt, 2) & """"
                           End If

                           ' For type 3, cells whose mc or mr is positive add nothing to the list.
                           If Not (isStr = 3 And (hPc.Item("mc") Or hPc.Item("mr")) > 0) Then
                               ' Each value is prefixed with a comma and the leading one is
                               ' dropped below. Example: type 0 cells 5, -2 and empty give
                               ' "5,(-2),".
                               sValue &= "," & sHandlerTxt
                           End If
                       Next
                   Next
                   If sValue <> "" Then sValue = sValue.Substring(1)
                   ' A binary (case-sensitive) replace swaps every occurrence of the placeholder
                   ' for the joined values.
                   formulaStr = Replace(formulaStr, sNew, sValue, , , CompareMethod.Binary)
               End If
           Next
           '加上界面返回的参数每次都必须重新设置参数，参数通过界面返回的情况v1.3版本修改
           oESCal = New ESCal10.CalculatorClass
           '替换公式中本身行和列的引用(主要解决函数引用自身行列的问题  ROW() COLUMN() 一般为"row()"  "column()" 两种情况处理)
           formulaStr = Replace(formulaStr, "ROW()", """" & r & """", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
           formulaStr = Replace(formulaStr, "COLUMN()", """" & c & """", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
           formulaStr = Replace(formulaStr, "row()", """" & r & """", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
           formulaStr = Replace(formulaStr, "column()", """" & c & """", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
           '执行依赖计算
           opt = oESCal.Calculate(formulaStr, CShort(bk), False)
           oESCal = Nothing
           '过滤计算的值
           v = clearDblMarks(opt, "cal")

           '根据单元格应用的样式转换数值
           hPc = CType(moArrV.Item(Sheet - 1)(r)(c), Hashtable)
           '公式的fid必须是对应的cell的实际的了id cell的fid为当前cell显示的fid 2008-7-16 结合中数索引
           moFormat.getValByStyle(CStr(getProp(hPc, "fid", "")), v, txt)
           Sheet -= 1
           ' With zeros hidden, a numeric zero result gets empty display text.
           If GetWorkBookOptions(moOptions, "view/window", "DisplayZeros") = "False" AndAlso IsNumeric(v) Then txt = IIf(CDbl(v) = 0, "", txt) '修改公式计算的单元格的隐藏问题 2010年8月20日
           ' Writing back into moArrV is what lets formulas computed later in doCalculate's depth
           ' order read this result.
           hPc.Item("v") = v '深度计算，更新数据 20080514
           hPc.Item("txt") = txt '深度计算，更新数据 20080514
       End Sub

       ''' <summary>
       ''' 判断参与计算的参数的类型0--数字 1--字符串 2--日期格式 3--字符和日期格式的符合体
       ''' </summary>
       ''' <param name="index"></param>
       ''' <param name="r"></param>
       ''' <param name="c"></param>
       ''' <param name="tsNode"></param>
       ''' <returns></returns>
       ''' <remarks></remarks>
       Function isString(ByVal index As Integer, ByVal r As Integer, ByVal c As Integer, ByVal tsNode As XmlElement) As Integer
           Dim fNode As XmlElement
           ' Returns the bt of the ts field covering the cell, or 0 when there is no ts node or no
           ' field covers it.
           If tsNode Is Nothing Then Return 0
           fNode = tsNode.SelectSingleNode("t/f[@sh=" & index & " and @r1<=" & r & " and @r2>=" & r & " and @c1<=" & c & " and @c2>=" & c & "]")
           If fNode IsNot Nothing Then Return CInt(fNode.GetAttribute("bt"))
           Return 0
       End Function

       Public Shared Function clearDblMarks(ByVal result As String, Optional ByVal useBy As String = "") As String
           ' Strips one pair of enclosing quotes, prefixes a bare leading decimal point with 0
           ' (".5" becomes "0.5"), and for "cal" results collapses doubled quotes in non-numeric
           ' text, so a result of "a""b" wrapped in quotes becomes a"b.
           result = Trim(result)
           If Len(result) = 0 Then Return ""
           '仅强制对计算后的结果添加前导标识
           If Left(result, 1) = """" And Right(result, 1) = """" Then result = Mid(result, 2, Len(result) - 2)
           If IsNumeric(result) Then
               If Left(result, 1) = "." Then result = "0" & result
           Else
               '将引号替换为双引号
               If useBy = "cal" Then result = result.Replace("""""", """")
           End If
           Return result
       End Function

       Sub calFormatConditions(ByVal oFcsNode As XmlElement)

       End Sub

End Class
