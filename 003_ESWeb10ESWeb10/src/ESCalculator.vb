' Recalculates formula cells of a workbook held in memory, together with their condition formats
' and data validations, using the formula, type and range descriptions of an XML template.
' Dependent cells are collected first: getNeedCalCellsByFlds, getNeedCalCellsByArrParam and
' getNeedCalCellsByParam follow pc reference ranges in the formula set and fill a table that maps
' cell ids to an order value. doCalculate then sorts that table and calls Calculate for each cell.
' Calculate puts the current referenced values into the formula text, evaluates it with the
' ESCal10 calculator and writes v and txt back into the shared moArrV grid. getFmtConditionByParam
' with appFmtCondition, and getDataValidationByParam with appDataValidation, use the same
' collect-then-apply pattern, and results for the client go into a caller's Hashtable through
' PubWeb helpers.
Imports System.Xml

Public Class ESCalculator

    ''' <summary>
    ''' Turns each calculated value into display text, chosen by the cell's fid.
    ''' </summary>
    Private moFormat As ESWeb10.ESFormat
    ''' <summary>
    ''' Formats a cell again after a condition format has matched it; the txt is replaced only when
    ''' getValByStyle returns True.
    ''' </summary>
    Private moIfFormat As ESWeb10.ESFormat

    ''' <summary>
    ''' Indexed by zero-based sheet, then row, then column, and each cell is a Hashtable with
    ''' entries such as v, txt, s, fid and css. Calculate and calFormatConditions write into it, so
    ''' later formulas read the new values.
    ''' </summary>
    Private moArrV As System.Collections.ArrayList       '公式数组
    Private moTpRoot As System.Xml.XmlElement           '模板文件
    Private moFsRoot As System.Xml.XmlElement           '格式集
    Private moTsRoot As System.Xml.XmlElement           '类型集
    Private moFcsAllRoot As System.Xml.XmlElement       '格式条件
    Private moDvsAllRoot As System.Xml.XmlElement       '数据有效性
    Private moOptions As System.Xml.XmlElement
    ''' <summary>
    ''' Read once in the constructor and used by doCalculate to blank the txt of zero results that
    ''' are sent to the client.
    ''' </summary>
    Private m_bDontDisplayZeros As Boolean
    ''' <summary>
    ''' Indexed by zero-based sheet; each item must have an isHide entry, which doCalculate reads.
    ''' </summary>
    Private m_oSheetInfo As System.Collections.ArrayList

    ''' <summary>初始化ESCalculator类的新实例</summary>
    ''' <remarks></remarks>
    Public Sub New(ByRef tpRoot As System.Xml.XmlElement, ByRef arrV As System.Collections.ArrayList, ByRef oESFormat As ESWeb10.ESFormat, ByRef oIfESFormat As ESWeb10.ESFormat, ByVal sheetInfo As ArrayList)
        ' The grid, the formatters and the sheet list are kept as references, so writes made here
        ' change the caller's objects.
        moArrV = arrV
        moFormat = oESFormat
        moIfFormat = oIfESFormat
        moTpRoot = tpRoot
        ' getNeedCalCellsByParam and Calculate query moFsRoot and moTsRoot directly, so the
        ' template needs WebContent/fs and ts for those methods.
        moFsRoot = tpRoot.SelectSingleNode("WebContent/fs")
        moTsRoot = tpRoot.SelectSingleNode("ts")
        moFcsAllRoot = tpRoot.SelectSingleNode("WebContent/fcsall")
        moDvsAllRoot = tpRoot.SelectSingleNode("WebContent/dvsall")
        moOptions = tpRoot.SelectSingleNode("WebContent/options")
        ' True only when the option text is exactly "False"; any other text leaves zeros shown.
        m_bDontDisplayZeros = (ESWeb10.PubWeb.GetWorkBookOptions(moOptions, "view/window", "DisplayZeros") = "False")
        ' Only doCalculate uses this, to keep cells of hidden sheets out of arrResult.
        m_oSheetInfo = sheetInfo
    End Sub

    ''' <summary>依次计算指定单元格集合的公式</summary>
    ''' <param name="hCells">待计算的单元格集合(key:sh r c; value:order)</param>
    ''' <param name="arrResult">指定用于存放计算结果的哈希表 key:sh r; sub key:c; value:{v:计算结果; txt:格式化结果}</param>
    ''' <remarks>把有计算结果的单元格放到arrResult中</remarks>
    Public Sub doCalculate(ByVal hCells As Hashtable, ByRef arrResult As Hashtable)

        Dim mSh As Int32, mC As Int32, mR As Int32

        '排序
        If hCells.Count = 0 Then Exit Sub
        ' An empty hCells ends the method before this point and leaves arrResult untouched. order
        ' and akey are parallel arrays filled from one enumeration, so index i pairs a cell id
        ' with its order value.
        Dim order(hCells.Count - 1) As Integer
        Dim akey(hCells.Count - 1) As String
        Dim ie As IEnumerator = hCells.GetEnumerator()
        Dim iCnt As Int32 = 0
        While ie.MoveNext()
            Dim mCell As Object = ie.Current
            order(iCnt) = mCell.value : akey(iCnt) = mCell.key
            iCnt += 1
        End While
        ' Array.Sort(keys, items) sorts order ascending and moves the akey entries with it. For
        ' example, a cell with order 4 and a cell with order 1 are computed as the order-1 cell
        ' first. Its new value is then already in moArrV when the later formula reads it. Equal
        ' orders have no defined sequence.
        Array.Sort(order, akey) '排序

        ' The loop walks the ids in their sorted order.
        ie = akey.GetEnumerator()
        ' v and txt are reused across iterations. Calculate assigns v on each path it takes.
        Dim v As String = "" : Dim txt As String = ""
        While ie.MoveNext()
            Dim strCellId As String = CStr(ie.Current)
            ' parseId gives the 1-based sheet number used by Calculate and by the template XML.
            PubWeb.parseId(strCellId, mSh, mR, mC)
            ' Calculate also stores the result in moArrV. Cells on hidden sheets are therefore
            ' still computed and kept for later formulas, even though they are not reported.
            Calculate(mSh, mR, mC, v, txt)

            ' m_oSheetInfo and PushV both take the zero-based sheet index, hence mSh - 1.
            If Not (arrResult Is Nothing) AndAlso Not m_oSheetInfo.Item(mSh - 1).Item("isHide") Then
                ' When zeros are hidden, a numeric zero keeps its v but is sent with an empty txt.
                ' "0.00" counts as well, because the comparison is made on the Double.
                If m_bDontDisplayZeros AndAlso IsNumeric(v) AndAlso CDbl(v) = 0 Then txt = ""
                PubWeb.PushV(arrResult, mSh - 1, mR, mC, v, txt)
            End If
        End While

    End Sub


    ''' <summary>获取指定单元格集合的格式条件编号集合</summary>
    ''' <param name="fcsAllNode">格式条件集节点</param>
    ''' <param name="sh">待获取的单元格集合</param>
    ''' <param name="r"></param>
    ''' <param name="c"></param>
    ''' <param name="hResult">存放指定单元格的格式条件集节点</param>
    ''' <remarks></remarks>
    Public Sub getFmtConditionByParam(ByVal fcsAllNode As XmlElement, ByVal sh As Integer, ByVal r As Integer, ByVal c As Integer, ByRef hResult As Hashtable)

        ' Builds hResult, which maps a cell id to an fcs group. Its keys are the cells whose
        ' condition formats must be checked again after (sh, r, c) changed: the cell itself when
        ' it lies in a value condition's range, and each target cell whose condition formula reads
        ' it.
        Dim rSh As Integer, rR As Integer, rC As Integer '保存对应的主格式集单元格位置
        Dim oFcs As XmlElement
        ' Selects fcs groups that hold a cell-value condition (fc type=1) and whose sibling rng
        ' covers the cell. The predicate inside fc reaches that rng through ../rng.
        Dim oFcsRootList As XmlNodeList = fcsAllNode.SelectNodes("fcs[fc[@type=1 and ../rng/@sh=" & sh & " and ../rng/@r1<=" & r & " and ../rng/@r2>=" & r & " and ../rng/@c1<=" & c & " and ../rng/@c2>=" & c & "]]")

        For Each oFcs In oFcsRootList
            ' The key is the changed cell itself. The first group found for a key stays, and later
            ' groups for the same cell are dropped.
            Dim strKey As String = PubWeb.joinId(sh, r, c)
            If Not hResult.ContainsKey(strKey) Then hResult.Add(strKey, oFcs)
        Next

        Dim strPath As String
        ' Selects pc references under condition formulas that cover the cell. A pc matches through
        ' its base rectangle, through that rectangle with the row end taken from r2_n, or through
        ' it with the column end taken from c2_n.
        strPath = "fcs/fc/fm/pc[@sh='" & sh & "' and ("
        strPath = strPath & "(@r1<=" & r.ToString & " and @r2>=" & r.ToString & " and @c1<=" & c.ToString & " and @c2>=" & c.ToString & ")"
        strPath = strPath & " or (@r1<=" & r.ToString & " and @r2_n>=" & r.ToString & " and @c1<=" & c.ToString & " and @c2>=" & c.ToString & ")"
        strPath = strPath & " or (@r1<=" & r.ToString & " and @r2>=" & r.ToString & " and @c1<=" & c.ToString & " and @c2_n>=" & c.ToString & ")"
        strPath = strPath & ")]"
        oFcsRootList = fcsAllNode.SelectNodes(strPath)

        Dim oPc As XmlElement, oFc As XmlElement
        For Each oPc In oFcsRootList '遍历每一个包含指定单元格的fm/rcs节点找到相应的格式条件并添加到hResult中

            ' The chain is pc to fm to fc to fcs, so oFc holds the fcs group, which is the node
            ' appFmtCondition passes on.
            oFc = oPc.ParentNode.ParentNode.ParentNode

            Dim oRng As XmlElement = oFc.SelectSingleNode("rng")

            ' A rng of more than one cell is narrowed by getResultRng to the target cells whose
            ' reference includes (r, c). A single-cell rng is keyed directly.
            If CLng(oRng.GetAttribute("r2")) > CLng(oRng.GetAttribute("r1")) Or CLng(oRng.GetAttribute("c2")) > CLng(oRng.GetAttribute("c1")) Then
                rSh = oRng.GetAttribute("sh")
                Dim minR As Integer, maxR As Integer, minC As Integer, maxC As Integer
                getResultRng(oPc, oRng, r, c, minR, minC, maxR, maxC)

                For rR = minR To maxR
                    For rC = minC To maxC
                        ' Each dependent cell maps to the whole group; a key that is already
                        ' present keeps its first group.
                        Dim strKey As String = PubWeb.joinId(rSh, rR, rC)
                        If Not hResult.ContainsKey(strKey) Then hResult.Add(strKey, oFc) '关联一个单元格
                    Next
                Next
            Else
                Dim strKey As String = PubWeb.joinId(CInt(oRng.GetAttribute("sh")), CLng(oRng.GetAttribute("r1")), CLng(oRng.GetAttribute("c1")))
                If Not hResult.ContainsKey(strKey) Then hResult.Add(strKey, oFc) '关联一个单元格
            End If

        Next
    End Sub

    ''' <summary>根据数据字典的修改编号获取Excel中需要计算的单元格集合</summary>
    ''' <param name="fldIds">数据字典的修改编号集合</param>
    ''' <param name="hFormulaCells">没有计算的单元格(key:sh_r_c; value:r_c_sh_t_maxLvl)</param>
    ''' <remarks></remarks>
    Public Sub getNeedCalCellsByFlds(ByVal fldIds As String, ByRef hFormulaCells As Hashtable)
        Dim rSh As Int32, rC1 As Int32, rC2 As Int32, rR1 As Int32, rR2 As Int32, rR As Int32, rC As Int32
        ' fldIds is a comma-separated list. Putting commas around both sides makes contains()
        ' match whole ids only: with "3,7", an @i of "7" matches through ",7,", but an @i of "37"
        ' does not.
        Dim oTFAll As XmlNodeList = moTsRoot.SelectNodes("t/f[contains('," & fldIds & ",',concat(',',@i,','))]")
        Dim oTF As XmlElement
        For Each oTF In oTFAll
            rSh = oTF.GetAttribute("sh") : rR1 = oTF.GetAttribute("r1") : rC1 = oTF.GetAttribute("c1")
            rR2 = oTF.GetAttribute("r2") : rC2 = oTF.GetAttribute("c2")
            ' Every cell of each matched type range counts as changed, and the cells that depend
            ' on it are gathered into hFormulaCells.
            For rR = rR1 To rR2
                For rC = rC1 To rC2
                    getNeedCalCellsByParam(rSh, rR, rC, hFormulaCells)
                Next
            Next
        Next
    End Sub

    ''' <summary>获取上一次计算中的待计算的单元格集合</summary>
    ''' <param name="arrParam">上一次计算中的待计算单元格集合（{t:sh;r:r;c:c}）</param>
    ''' <param name="hFormulaCells">没有计算的单元格(key:sh_r_c; value:r_c_sh_t_maxLvl)</param>
    ''' <remarks></remarks>
    Public Sub getNeedCalCellsByArrParam(ByRef arrParam As System.Collections.ArrayList, ByRef hFormulaCells As Hashtable)
        Dim mC As Int32
        Dim mR As Int32
        Dim mSh As Int32
        Dim hParam As Hashtable
        Dim enum1 As IEnumerator = arrParam.GetEnumerator()
        While enum1.MoveNext()
            hParam = enum1.Current
            ' The "t" entry holds a zero-based sheet index, while getNeedCalCellsByParam and the
            ' XML use 1-based sheets.
            mSh = hParam.Item("t") + 1
            mR = hParam.Item("r")
            mC = hParam.Item("c")
            getNeedCalCellsByParam(mSh, mR, mC, hFormulaCells)
        End While
    End Sub

    ''' <summary>获取指定被计算单元格所在的计算单元格集合并添加到hFormulaCells中</summary>
    ''' <param name="hFormulaCells">没有计算的单元格(key:r_c_sh; value:t_maxLvl)</param>
    ''' <remarks></remarks>
    Public Sub getNeedCalCellsByParam(ByVal sh As Integer, ByVal r As Integer, ByVal c As Integer, ByRef hFormulaCells As Hashtable)
        Dim rSh As Int32, rR1 As Int32, rC1 As Int32, rR2 As Int32, rC2 As Int32, rR As Int32, rC As Int32
        Dim strPath As String
        ' A formula set without children means no cell depends on another, so hFormulaCells stays
        ' as it was.
        If moFsRoot.ChildNodes.Count = 0 Then Exit Sub
        Dim oRcAll As XmlNodeList

        strPath = ""
        ' Finds references under every formula target rc that cover (sh, r, c). Each reference is
        ' tested by its base rectangle, or by the rectangle with its row end taken from r2_n or
        ' its column end taken from c2_n.
        strPath = "fm/rcs/rc/pc[@sh='" & sh & "' and ("
        strPath = strPath & "(@r1<=" & r.ToString & " and @r2>=" & r.ToString & " and @c1<=" & c.ToString & " and @c2>=" & c.ToString & ")"
        strPath = strPath & " or (@r1<=" & r.ToString & " and @r2_n>=" & r.ToString & " and @c1<=" & c.ToString & " and @c2>=" & c.ToString & ")"
        strPath = strPath & " or (@r1<=" & r.ToString & " and @r2>=" & r.ToString & " and @c1<=" & c.ToString & " and @c2_n>=" & c.ToString & ")"
        strPath = strPath & ")]"
        oRcAll = moFsRoot.SelectNodes(strPath)

        Dim oRc As XmlElement, oPc As XmlElement
        For Each oPc In oRcAll
            ' The parent rc lists the target cells whose formula holds this reference.
            oRc = oPc.ParentNode
            rSh = oRc.GetAttribute("sh")

            ' An absent r2 counts as 0, so an rc without r2 spans more than one cell only when its
            ' columns do.
            If CLng(IIf(oRc.HasAttribute("r2"), oRc.GetAttribute("r2"), 0)) > CLng(oRc.GetAttribute("r1")) _
                Or CLng(oRc.GetAttribute("c2")) > CLng(oRc.GetAttribute("c1")) Then
                ' getResultRng limits the rc to the target cells that actually read (r, c) when
                ' the reference moves with its target. Otherwise the whole rc is kept.
                getResultRng(oPc, oRc, r, c, rR1, rC1, rR2, rC2)
                For rR = rR1 To rR2
                    For rC = rC1 To rC2
                        Dim strKey As String = PubWeb.joinId(rSh, rR, rC)
                        ' The ContainsKey test drops duplicates and also ends the recursion, so
                        ' circular references stop instead of looping. Each new cell is then
                        ' treated as changed itself, which adds its own dependents and gives the
                        ' transitive set.
                        If Not hFormulaCells.ContainsKey(strKey) Then
                            ' The stored value is the order from getFormulaDeep, which doCalculate
                            ' later sorts by.
                            hFormulaCells.Add(strKey, getFormulaDeep(rR, rC, oRc))
                            Call getNeedCalCellsByParam(rSh, rR, rC, hFormulaCells)
                        End If
                    Next
                Next
            Else
                ' A single-cell target is keyed and followed in the same way.
                rR = oRc.GetAttribute("r1") : rC = oRc.GetAttribute("c1")

                Dim strKey As String = PubWeb.joinId(rSh, rR, rC)
                If Not hFormulaCells.ContainsKey(strKey) Then
                    hFormulaCells.Add(strKey, getFormulaDeep(rR, rC, oRc))
                    getNeedCalCellsByParam(rSh, rR, rC, hFormulaCells)

                End If
            End If
        Next ' End For Each oPc
    End Sub

    ''' <summary>获取主格式集rc应用时的实际范围</summary>
    ''' <param name="pcNode">主格式集pc</param>
    ''' <param name="rcNode">主格式集rc</param>
    ''' <param name="r">单元格所在行</param>
    ''' <param name="c">单元格所在列</param>
    ''' <param name="r1">实际行起点</param>
    ''' <param name="c1">实际列起点</param>
    ''' <param name="r2">实际行终点</param>
    ''' <param name="c2">实际列终点</param>
    ''' <remarks></remarks>
    Public Sub getResultRng(ByVal pcNode As XmlElement, ByVal rcNode As XmlElement, ByVal r As Integer, ByVal c As Integer, ByRef r1 As Integer, ByRef c1 As Integer, ByRef r2 As Integer, ByRef c2 As Integer)
        ' Answers which target cells of rc read input cell (r, c) through pc. It is the reverse of
        ' getParamsRng, and the result comes back through r1, c1, r2 and c2.
        Dim i As Integer
        ' The default result is the whole rc target range.
        r1 = rcNode.GetAttribute("r1") : r2 = rcNode.GetAttribute("r2") : c1 = rcNode.GetAttribute("c1") : c2 = rcNode.GetAttribute("c2")
        ' Only a target that spans rows, with a reference that has r1_n (its start row for the
        ' last target row), can narrow the rows.
        If CLng(IIf(rcNode.HasAttribute("r2"), rcNode.GetAttribute("r2"), 0)) > CLng(rcNode.GetAttribute("r1")) AndAlso pcNode.Attributes.GetNamedItem("r1_n") IsNot Nothing Then
            ' Narrowing happens only when both ends of the reference move with the target. A
            ' reference with a fixed start or end keeps every target row.
            If CLng(pcNode.GetAttribute("r1")) < CLng(pcNode.GetAttribute("r1_n")) And CLng(IIf(pcNode.HasAttribute("r2"), pcNode.GetAttribute("r2"), 0)) < CLng(pcNode.GetAttribute("r2_n")) Then   '公式与主格式集不对应
                Dim nErr2Col As Integer = -1
                Dim nErrCol As Integer = -1
                ' Offset i shifts the reference window to [pc.r1+i, pc.r2+i]. nErr2Col records the
                ' first offset whose window holds r, and nErrCol the last offset before the first
                ' miss. Example: rc rows 5..14 and pc r1=2, r2=4, r1_n=11, r2_n=13, with r=6. The
                ' windows for i=2, 3 and 4 contain 6 and i=5 gives [7,9], so the rows are 7..9.
                For i = 0 To (pcNode.GetAttribute("r1_n") - pcNode.GetAttribute("r1"))
                    If CDbl(pcNode.GetAttribute("r1")) + i <= r And r <= IIf(pcNode.HasAttribute("r2"), pcNode.GetAttribute("r2"), 0) + i Then
                        If nErr2Col = -1 Then
                            nErr2Col = i
                        End If
                    Else
                        If Not nErr2Col = -1 Then
                            nErrCol = i - 1
                            Exit For
                        End If
                    End If
                Next

                ' If the windows still held r at the last offset, the For loop leaves i one past
                ' its end, so i - 1 is that last offset.
                If Not nErr2Col = -1 And nErrCol = -1 Then
                    nErrCol = i - 1
                End If
                ' When no window holds r, both offsets become 0 and the result falls back to the
                ' first target row.
                If nErr2Col = -1 Then nErr2Col = 0
                If nErrCol = -1 Then nErrCol = 0
                ' Offsets are counted from rc.r1, the first target row.
                r1 = CInt(CDbl(rcNode.GetAttribute("r1")) + nErr2Col)
                r2 = CInt(CDbl(rcNode.GetAttribute("r1")) + nErrCol)

            End If

        End If

        ' Columns are narrowed the same way, using c1, c2, c1_n and c2_n.
        If CLng(rcNode.GetAttribute("c2")) > CLng(rcNode.GetAttribute("c1")) AndAlso pcNode.Attributes.GetNamedItem("c1_n") IsNot Nothing Then
            If CLng(pcNode.GetAttribute("c1")) < CLng(pcNode.GetAttribute("c1_n")) And CLng(pcNode.GetAttribute("c2")) < CLng(pcNode.GetAttribute("c2_n")) Then   '公式与主格式集不对应
                Dim nErr2Col As Integer = -1
                Dim nErrCol As Integer = -1
                For i = 0 To (pcNode.GetAttribute("c1_n") - pcNode.GetAttribute("c1"))
                    If CDbl(pcNode.GetAttribute("c1")) + i <= c And c <= CDbl(pcNode.GetAttribute("c2")) + i Then
                        If nErr2Col = -1 Then
                            nErr2Col = i
                        End If
                    Else
                        If Not nErr2Col = -1 Then
                            nErrCol = i - 1
                            Exit For
                        End If
                    End If

                Next
                If Not nErr2Col = -1 And nErrCol = -1 Then
                    nErrCol = i - 1
                End If
                If nErr2Col = -1 Then nErr2Col = 0
                If nErrCol = -1 Then nErrCol = 0
                c1 = CInt(CDbl(rcNode.GetAttribute("c1")) + nErr2Col)
                c2 = CInt(CDbl(rcNode.GetAttribute("c1")) + nErrCol)

            End If
        End If
        ' The clamps keep each range at least one cell wide.
        If r2 < r1 Then r2 = r1
        If c2 < c1 Then c2 = c1

    End Sub


    ''' <summary>获取主格式指定单元格应用时的实际范围</summary>
    ''' <param name="rcNode">主格式集rc节点</param>
    ''' <param name="pcNode">主格式集pc节点</param>
    ''' <param name="r">待应用的单元格行位置</param>
    ''' <param name="c">待应用的单元格列位置</param>
    ''' <param name="r1">获取的实际的起始行位置</param>
    ''' <param name="c1">获取的实际的起始列位置</param>
    ''' <param name="r2">获取的实际的结束行位置</param>
    ''' <param name="c2">获取的实际的结束列位置</param>
    ''' <param name="formulaIsMergedR">参数：计算结束的时候返回给调用者，表示是否发生了行的合并</param>
    ''' <param name="formulaIsMergedC">参数：计算结束的时候返回给调用者，表示是否发生了列的合并</param>
    ''' <remarks></remarks>
    Public Sub getParamsRng(ByVal rcNode As XmlElement, ByVal pcNode As XmlElement, ByVal r As Integer, ByVal c As Integer _
                            , ByRef r1 As Integer, ByRef c1 As Integer, ByRef r2 As Integer, ByRef c2 As Integer _
                            , Optional ByRef formulaIsMergedR As Boolean = False, Optional ByRef formulaIsMergedC As Boolean = False)

        ' Gives the rectangle that pc reads for one target cell (r, c) of rc. The flags tell the
        ' caller that rows or columns were shifted from the base rectangle.
        Dim bError As Boolean = False
        ' The base rectangle of pc is the reference of the first target cell.
        r1 = CInt(IIf(pcNode.GetAttribute("r1"), pcNode.GetAttribute("r1"), 0)) : c1 = CInt(IIf(pcNode.GetAttribute("c1"), pcNode.GetAttribute("c1"), 0))
        r2 = CInt(IIf(pcNode.HasAttribute("r2"), pcNode.GetAttribute("r2"), 0)) : c2 = CInt(IIf(pcNode.GetAttribute("c2"), pcNode.GetAttribute("c2"), 0))

        ' Only a row-spanning target with r1_n set has a reference that moves with the row.
        If CLng(IIf(rcNode.HasAttribute("r2"), rcNode.GetAttribute("r2"), 0)) > CLng(rcNode.GetAttribute("r1")) AndAlso pcNode.Attributes.GetNamedItem("r1_n") IsNot Nothing Then
            ' A moving start shifts by the target's row offset from rc.r1. For example, rc.r1=5,
            ' r=8 and pc.r1=2 give r1=5.
            If CLng(pcNode.GetAttribute("r1")) < CLng(pcNode.GetAttribute("r1_n")) Then   '公式与主格式集不对应
                r1 = pcNode.GetAttribute("r1") + r - rcNode.GetAttribute("r1")
                formulaIsMergedR = True
            End If

            ' The end moves on its own, so a fixed start with a moving end gives a growing range.
            ' For example, pc r1=2 with r1_n=2, r2=4 and r2_n=13, at r=8 and rc.r1=5, reads rows
            ' 2..7.
            If CLng(IIf(pcNode.HasAttribute("r2"), pcNode.GetAttribute("r2"), 0)) < CLng(pcNode.GetAttribute("r2_n")) Then
                r2 = IIf(pcNode.HasAttribute("r2"), pcNode.GetAttribute("r2"), 0) + r - rcNode.GetAttribute("r1")
                formulaIsMergedR = True
            End If
        End If

        ' Columns use the same rule with c1_n and c2_n, offset from rc.c1.
        If CLng(rcNode.GetAttribute("c2")) > CLng(rcNode.GetAttribute("c1")) AndAlso pcNode.Attributes.GetNamedItem("c1_n") IsNot Nothing Then
            If CLng(pcNode.GetAttribute("c1")) < CLng(pcNode.GetAttribute("c1_n")) Then   '公式与主格式集不对应
                c1 = pcNode.GetAttribute("c1") + c - rcNode.GetAttribute("c1")
                formulaIsMergedC = True
            End If

            If CLng(pcNode.GetAttribute("c2")) < CLng(pcNode.GetAttribute("c2_n")) Then
                c2 = pcNode.GetAttribute("c2") + c - rcNode.GetAttribute("c1")
                formulaIsMergedC = True
            End If
        End If
        ' A reversed result collapses to its start.
        If r2 < r1 Then r2 = r1
        If c2 < c1 Then c2 = c1

    End Sub

    ''' <summary>
    ''' Order value of one target cell: the rc's deep attribute (0 when absent), plus step times the
    ''' row offset for a row-spanning rc, plus step times the column offset for a column-spanning
    ''' rc. For example, deep=2, step=1, rc rows 5..14 and r=8 give 5. Without step, the offsets add
    ''' nothing.
    ''' </summary>
    Public Shared Function getFormulaDeep(ByVal r As Integer, ByVal c As Integer, ByVal rcNode As XmlElement) As Integer

        Dim nDeep As Integer = IIf(rcNode.HasAttribute("deep"), rcNode.GetAttribute("deep"), 0)
        Dim nStep As Integer = 0
        If CLng(IIf(rcNode.HasAttribute("r2"), rcNode.GetAttribute("r2"), 0)) > CLng(rcNode.GetAttribute("r1")) Then
            If Not rcNode.Attributes.GetNamedItem("step") Is Nothing Then
                nStep = CInt(rcNode.GetAttribute("step"))
            Else
                nStep = 0
            End If
            nDeep += (r - rcNode.GetAttribute("r1")) * nStep
        End If
        If CLng(rcNode.GetAttribute("c2")) > CLng(rcNode.GetAttribute("c1")) Then
            If Not rcNode.Attributes.GetNamedItem("step") Is Nothing Then
                nStep = CInt(rcNode.GetAttribute("step"))
            Else
                nStep = 0
            End If
            nDeep += (c - rcNode.GetAttribute("c1")) * nStep
        End If

        getFormulaDeep = nDeep
    End Function

    ''' <summary>计算单元格（Sheet中的rows行cols列）的值</summary>
    ''' <param name="Sheet">工作表索引</param>
    ''' <param name="r">行</param>
    ''' <param name="c">列</param>
    ''' <param name="v">单元格的值</param>
    ''' <param name="txt">单元格格式化以后的值</param>
    ''' <param name="rm">资源：A resource manager object from which the caller context determines which resource to return.</param>
    ''' <remarks>需要计算Excel的公式</remarks>
    Private Sub Calculate(ByVal Sheet As String, ByVal r As Integer, ByVal c As Integer, ByRef v As String, ByRef txt As String _
                          , Optional ByVal rm As System.Resources.ResourceManager = Nothing)
        ' Evaluates the formula of one cell (Sheet is the 1-based sheet number) and stores the
        ' value and display text in moArrV as well as in v and txt.
        Dim cStart As Integer = 0, cEnd As Integer = 0, rEnd As Integer = 0
        Dim mNewR As Integer = 0
        Dim rFlagC As Integer = 0
        Dim rFlagR As Integer = 0
        Dim oIsString As Integer = 0
        Dim bFlag As Boolean = False '日期型参数
        Dim bQuote As Boolean = False '字符型参数
        Dim BaseTypes As Integer = 0
        ' The bt of the type range covering the cell goes to the calculator as the expected result
        ' type. It is 0 when no range covers the cell.
        Dim oTFsRoot As XmlElement = moTsRoot.SelectSingleNode("t/f[@sh='" & Sheet & "' and @r1<=" & r & " and @r2>=" & r & " and @c1<=" & c & " and @c2>=" & c & "]")
        If Not oTFsRoot Is Nothing Then
            BaseTypes = oTFsRoot.GetAttribute("bt")
        End If


        ' Only an rc whose own rectangle holds the cell counts. Without one the cell has no
        ' formula: v and txt are cleared and moArrV is not touched.
        Dim oFsRoot As XmlElement = moFsRoot.SelectSingleNode("fm/rcs/rc[@sh='" & Sheet.ToString & "' and @r1<=" & r.ToString & " and @r2>=" & r.ToString & " and @c1<=" & c.ToString & " and @c2>=" & c.ToString & "]")
        If oFsRoot Is Nothing Then
            v = ""
            txt = ""
            Exit Sub
        End If
        ' The chain is rc to rcs to fm. The txt1 child holds the formula text, with the
        ' placeholder names that pas lists.
        Dim oFmNode As XmlElement = oFsRoot.ParentNode.ParentNode
        Dim strfm As String = oFmNode.SelectSingleNode("txt1").InnerText
        Dim oPa As XmlElement, oPas As XmlElement = oFmNode.SelectSingleNode("pas")
        Dim strOldParamName As String
        Dim strParamValue As String
        Dim iParamSh As Integer
        Dim oPc As XmlElement '当前使用的pc节点
        Dim mCell As Hashtable
        Dim orr As System.Collections.ArrayList
        Dim or2 As System.Collections.ArrayList
        '建立参数字符串
        Dim strParams As String
        ' Each pa gives a placeholder name, the 1-based sheet it reads and an i that selects the
        ' pc of the same number under this rc.
        For Each oPa In oPas.ChildNodes
            strOldParamName = oPa.InnerText
            iParamSh = oPa.GetAttribute("sh")


            '实际单元格返回
            oPc = oFsRoot.SelectSingleNode("pc[@i=" & oPa.GetAttribute("i") & "]")
            Dim formulaIsMergedR As Boolean = False, formulaIsMergedC As Boolean = False
            ' getParamsRng gives the rectangle that this cell's copy of the reference reads.
            getParamsRng(oFsRoot, oPc, r, c, mNewR, cStart, rEnd, cEnd, formulaIsMergedR, formulaIsMergedC)

            '当前参数指向自身则跳过，避免stack over
            If iParamSh = 0 Then
                ' A placeholder of sheet 0 stays unreplaced in the formula text.
                Continue For
            End If


            ' moArrV is indexed by zero-based sheet, hence iParamSh - 1.
            orr = moArrV(iParamSh - 1)
            ' A shifted row range that runs past the sheet's last row falls back to the base rows
            ' of pc, so the row lookups below stay inside the list.
            If formulaIsMergedR Then
                rFlagR = orr.Count - 1
                If mNewR > rFlagR Or rEnd > rFlagR Then
                    mNewR = oPc.GetAttribute("r1") : rEnd = oPc.GetAttribute("r2")
                End If

            End If

            ' The column bound is checked against the length of row mNewR only.
            If formulaIsMergedC Then
                rFlagC = CType(orr(mNewR), System.Collections.ArrayList).Count - 1
                If cStart > rFlagC Or cEnd > rFlagC Then
                    cStart = oPc.GetAttribute("c1") : cEnd = oPc.GetAttribute("c2")
                End If
            End If

            strParams = ""
            ' Values are read row by row, left to right, and joined with commas. An empty value
            ' keeps its slot: 1, an empty cell and -2 become "1,,(-2)".
            For mR As Integer = mNewR To rEnd
                or2 = orr(mR)
                For mC As Integer = cStart To cEnd
                    mCell = or2.Item(mC)
                    strParamValue = mCell("v")

                    bFlag = False : bQuote = False

                    ' The bt of the referenced cell decides how its value is written into the
                    ' formula.
                    oIsString = isString(iParamSh, mR, mC, moTsRoot)
                    ' Type 1 values go in as numbers. Numeric text is rewritten through Double,
                    ' negatives get parentheses, and other non-empty text becomes 0.
                    If oIsString = 1 Then
                        If IsNumeric(strParamValue) Then
                            Dim sngDblParam As Double
                            sngDblParam = CDbl(strParamValue)
                            strParamValue = sngDblParam.ToString
                            If CDbl(strParamValue) < 0 Then strParamValue = "(" & strParamValue & ")"
                        ElseIf strParamValue <> "" Then
                            strParamValue = 0
                        End If
                        ' When the formula compares the placeholder with 0, an empty value becomes
                        ' 0 so the comparison has an operand.
                        If InStr(strfm, strOldParamName & "=0") > 0 Then
                            If strParamValue = "" Then
                                strParamValue = 0
                            End If
                        End If
                        ' When the formula compares the placeholder with an empty string, a value
                        ' of 0 is written as an empty string literal instead.
                        If InStr(strfm, strOldParamName & "=""""") > 0 Then
                            If strParamValue = "0" Then
                                strParamValue = """"""
                            End If
                        End If
                    ElseIf oIsString = 0 Then '既不是字符型也不是日期型，直接输出公式
                        ' Removes one pair of outer parentheses, so a stored "(-5)" is read as -5
                        ' before it is rewritten.
                        If strParamValue IsNot Nothing AndAlso strParamValue.Length > 2 AndAlso strParamValue.Substring(0, 1) = "(" AndAlso strParamValue.Substring(strParamValue.Length - 1, 1) = ")" Then
                            strParamValue = strParamValue.Substring(1, strParamValue.Length - 2)
                        End If
                        If IsNumeric(strParamValue) Then
                            Dim sngDblParam As Double

                            sngDblParam = CDbl(strParamValue)
                            strParamValue = sngDblParam.ToString

                            If CDbl(strParamValue) < 0 Then
                                strParamValue = "(" & strParamValue & ")"
                            End If
                        ElseIf IsDate(strParamValue) Then
                            ' A date becomes a #...# literal. Other non-empty text is quoted as it
                            ' stands.
                            strParamValue = "#" & strParamValue & "#"
                        ElseIf strParamValue <> "" Then
                            strParamValue = """" & strParamValue & """"
                        End If
                    ElseIf IsDate(strParamValue) Then
                        ' For the other types, a date is written as a #...# literal when the bt is
                        ' 3 or the text has at least 8 characters. Shorter dates and plain text
                        ' are quoted after PubWeb.instead.
                        If oIsString = 3 Then
                            bFlag = True
                        ElseIf strParamValue.Length >= 8 Then
                            bFlag = True
                        Else
                            bQuote = True
                        End If
                    ElseIf strParamValue <> "" Then
                        bQuote = True
                    End If


                    ' bFlag and bQuote are reset for each value, so only that value's own test
                    ' decides its wrapping.
                    If bFlag Then
                        strParamValue = "#" & strParamValue & "#"
                    ElseIf bQuote Then
                        strParamValue = """" & PubWeb.instead(strParamValue, 2) & """"
                    End If


                    ' In a bt 3 range, cells with a nonzero mc or mr entry are left out of the
                    ' list.
                    If Not (oIsString = 3 And (mCell("mc") Or mCell("mr")) > 0) Then
                        strParams += "," & strParamValue
                    End If

                Next
            Next

            ' Drops the comma added before the first value.
            If strParams <> "" Then strParams = strParams.Substring(1)

            ' Replace changes every occurrence of the placeholder name in the formula.
            strfm = Replace(strfm, strOldParamName, strParams)
        Next

        '使用ESCalculator计算公式结果
        Dim oCal As ESCal10.Calculator = New ESCal10.CalculatorClass
        '替换ROW()，COLUMN()函数为一个数字，而Calculator是计算结果
        strfm = Replace(strfm, "ROW()", """" & r & """")
        ' ROW() and COLUMN() become the cell's row and column as quoted strings, in upper and
        ' lower case, before evaluation.
        strfm = Replace(strfm, "COLUMN()", """" & c & """")
        strfm = Replace(strfm, "row()", """" & r & """")
        strfm = Replace(strfm, "column()", """" & c & """")
        ' The cell's bt goes to the calculator as the result type, as a Short.
        Dim result As String = oCal.Calculate(strfm, CShort(BaseTypes), False)
        oCal = Nothing


        ' clearDblMarks trims the result, removes one pair of outer quotes and, for "cal",
        ' collapses doubled quotes.
        v = clearDblMarks(result, "cal")

        ' Row and column index moArrV directly, with the same numbering as the template.
        mCell = moArrV(Sheet - 1)(r)(c)
        ' The cell's fid picks the display format that turns v into txt.
        moFormat.getValByStyle(PubWeb.getProp(mCell, "fid", ""), v, txt)

        '记录到内存中
        Sheet = Sheet - 1 'sh 索引基数

        '当设置不显示0时txt也要重置
        If PubWeb.GetWorkBookOptions(moOptions, "view/window", "DisplayZeros") = "False" Then
            ' The option is read again here, so the stored txt is also blanked for a zero, not
            ' only the one sent by doCalculate.
            If IsNumeric(v) Then txt = IIf(CDbl(v) = 0, "", txt)
        End If

        ' Writing back makes the new value visible to later formulas in doCalculate's order and to
        ' condition formats.
        mCell.Item("v") = v : mCell.Item("txt") = txt


    End Sub


    ''' <summary></summary>
    ''' <param name="index">Sheet索引id</param>
    ''' <param name="r">行号</param>
    ''' <param name="c">列号</param>
    ''' <param name="tsNode">t/f根节点 &lt;t&gt;&lt;f sh="1"/&gt;&lt;/t&gt;</param>
    ''' <returns>
    ''' <para>0:计算之后可能不光是字符（ROUND|JOIN</para>
    ''' <para>1:必定是字符（ABS|SUM|MAX|MIN|COUNT|AVERAGE|NPV</para>
    ''' <para>2:必定不是字符（DATEDIF|TODAY|NOW|YEAR|MONTH|DAY|DAYS360</para>
    ''' </returns>
    ''' <remarks>判断单元格的计算结果是否肯定为字符型</remarks>
    Public Function isString(ByVal index As Integer, ByVal r As Integer, ByVal c As Integer, ByVal tsNode As XmlElement) As Integer
        ' Returns the bt attribute of the type range covering the cell, and 0 when tsNode is
        ' Nothing or no range covers the cell. Calculate and the formula builder treat 1 as a
        ' number and 3 as a date.
        If tsNode Is Nothing Then Return 0

        ' The sheet number is compared unquoted here, while other queries compare @sh with a
        ' quoted value.
        Dim oTFsRoot As XmlElement = tsNode.SelectSingleNode("t/f[@sh=" & index & " and @r1<=" & r & " and @r2>=" & r & " and @c1<=" & c & " and @c2>=" & c & "]")
        If Not oTFsRoot Is Nothing Then
            Return oTFsRoot.GetAttribute("bt")
        Else
            Return 0
        End If

    End Function

    ''' <summary>starts with 0,format: "$1,234.25"</summary>
    ''' <param name="result"></param>
    ''' <param name="useBy">结果在何处被使用: common/calculator</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function clearDblMarks(ByVal result As String, Optional ByVal useBy As String = "") As String
        ' Cleans a calculator result. For example, a result of "a""b" in quotes, with useBy "cal",
        ' becomes a"b, and " .5" becomes "0.5".
        result = Trim(result)
        If Len(result) = 0 Then
            Return ""
        End If

        ' Only one outer pair of double quotes is removed.
        If Left(result, 1) = Chr(34) And Right(result, 1) = Chr(34) Then
            result = Mid(result, 2, Len(result) - 2)
        End If

        If IsNumeric(result) Then
            ' Numeric text starting with a point gets a leading zero.
            If Left(result, 1) = "." Then result = "0" & result
        Else
            '为了保证计算器能够正确的计算
            If useBy = "cal" Then result = result.Replace("""""", """")
        End If
        Return result
    End Function

    ''' <summary>向Excel中添加条件格式颜色</summary>
    ''' <param name="hCellAppFmtCondition">需要应用的单元格hashtable，key：sh_r_c；value：xmlElement(fc)</param>
    ''' <param name="arrResult">结果集，存放到用于客户端输出的结构中</param>
    ''' <remarks></remarks>
    Public Sub appFmtCondition(ByVal hCellAppFmtCondition As Hashtable, Optional ByRef arrResult As Hashtable = Nothing)
        ' Each entry from getFmtConditionByParam gives a cell id and an fcs group, and the cell's
        ' row and column limit the work to that one cell.
        Dim rSh As Int32, rR As Int32, rC As Int32
        Dim strKey As String
        Dim hDe As IEnumerator = hCellAppFmtCondition.GetEnumerator()
        Dim cfc As XmlElement
        While hDe.MoveNext()
            Dim de As Object = hDe.Current
            ' The sheet parsed from the key is not used, because calFormatConditions takes the
            ' sheet from the group's rng.
            strKey = de.key
            PubWeb.parseId(strKey, rSh, rR, rC)

            cfc = de.value 'fcall/fcs/fc

            calFormatConditions(cfc, arrResult, rR, rC)
        End While
    End Sub

    ''' <summary>计算指定单元格的所有条件格式并将符合条件的条件格式xml串返回到arrResult中</summary>
    ''' <param name="oFcsNode">指定待计算的条件格式xmlElement</param>
    ''' <param name="arrResult">结果集，存放到用于客户端输出的结构中</param>
    ''' <param name="thisR">待应用的单元格行</param>
    ''' <param name="thisC">待应用的单元格列</param>
    ''' <remarks></remarks>
    Friend Sub calFormatConditions(ByVal oFcsNode As XmlElement, Optional ByRef arrResult As Hashtable = Nothing, Optional ByVal thisR As Integer = 0, Optional ByVal thisC As Integer = 0)
        ' Picks a style id for each cell of the group: the group's default, or the xl of the first
        ' condition that matches. A changed style is stored in the cell's css entry and pushed to
        ' arrResult, and a matched cell's txt is formatted again.
        Dim oMatch As Object = Nothing
        Dim v2 As Object
        Dim bHasV2 As Boolean
        Dim outstring As String = String.Empty
        Dim iSh As Int32, iC2 As Int32, iR2 As Int32, iValueType As Int32
        Dim cId As String, cDefId As String, cText As String
        '获取主格式集第1个pc指向的主值,此值假定只有一个
        Dim cr As System.Xml.XmlElement = oFcsNode.SelectSingleNode("rng")
        ' The sh of rng is 1-based and iSh is the zero-based index into moArrV. The xl of rng is
        ' the style used when no condition matches.
        iSh = cr.GetAttribute("sh") - 1 : cDefId = cr.GetAttribute("xl")
        Dim iR1 As Integer, iC1 As Integer
        ' A positive thisR limits the work to that one cell. Otherwise the whole rng is processed.
        If thisR > 0 Then '计算单元格时
            iR1 = thisR : iR2 = thisR : iC1 = thisC : iC2 = thisC
        Else
            ' When r2 or c2 is absent, it is written into the XML as a copy of r1 or c1, so later
            ' range queries on this rng see both bounds.
            iR1 = cr.GetAttribute("r1") : iC1 = cr.GetAttribute("c1") : iR2 = iR1 : iC2 = iC1
            If Not cr.Attributes.GetNamedItem("r2") Is Nothing Then
                iR2 = cr.GetAttribute("r2")
            Else
                cr.SetAttribute("r2", iR2)
            End If
            If Not cr.Attributes.GetNamedItem("c2") Is Nothing Then
                iC2 = cr.GetAttribute("c2")
            Else
                cr.SetAttribute("c2", iC2)
            End If
        End If
        cr = Nothing

        Dim orr As System.Collections.ArrayList = moArrV(iSh)
        Dim or2 As System.Collections.ArrayList
        Dim cRc As Hashtable
        Dim v3 As Object
        Dim v4 As Object

        For ilc1 As Integer = iR1 To iR2
            or2 = orr(ilc1)
            For ilc2 As Integer = iC1 To iC2
                cRc = or2(ilc2)


                ' A cell whose s is -3 or lower is skipped, and its css and txt stay as they are.
                If CInt(cRc.Item("s")) <= -3 Then   '单元格锁定则不计算
                    Continue For
                End If
                cId = cDefId

                Dim colBaseTs As Integer = 0
                ' colBaseTs is the cell's bt, which decides how the values are compared.
                Dim oTFsRoot As XmlElement = moTsRoot.SelectSingleNode("t/f[@sh='" & iSh + 1 & "' and @r1<=" & ilc1 & " and @r2>=" & ilc1 & " and @c1<=" & ilc2 & " and @c2>=" & ilc2 & "]")
                If Not oTFsRoot Is Nothing Then
                    colBaseTs = oTFsRoot.GetAttribute("bt")
                End If

                ' Conditions are tried in document order, and the first match sets cId and ends
                ' the loop.
                Dim oFcList As XmlNodeList = oFcsNode.SelectNodes("fc")
                For Each oFc As XmlElement In oFcList

                    ' Cell-value condition: the cell's v is compared with the result of formula fm
                    ' i=1 and, for op 1 or 2, also with formula fm i=2.
                    If Not oFc.GetAttribute("type") = String.Empty AndAlso oFc.GetAttribute("type") = 1 Then
                        v3 = cRc("v")

                        ' Type 3 turns date text into Date. Type 1 turns text into Double, with
                        ' non-numeric text as 0, so "abc" compares as 0.
                        If colBaseTs = 3 And IsDate(v3) Then
                            v3 = CDate(v3)
                        ElseIf colBaseTs = 1 Then
                            If IsNumeric(v3) Then
                                v3 = CDbl(v3)
                            Else
                                v3 = 0
                            End If
                        End If

                        ' An empty op reads as 0, which matches no Case below.
                        iValueType = IIf(oFc.GetAttribute("op") = "", 0, oFc.GetAttribute("op"))
                        ' The bound formula is evaluated for this cell's row and column, so
                        ' references that move follow the cell.
                        v4 = calFormatConditions_calformula(oFc.SelectSingleNode("fm[@i=1]"), colBaseTs, ilc1, ilc2)


                        If colBaseTs = 3 And IsDate(v4) Then
                            v4 = CDate(v4)
                        ElseIf colBaseTs = 1 Then
                            If IsNumeric(v4) Then
                                v4 = CDbl(v4)
                            Else
                                v4 = 0
                            End If
                        End If

                        bHasV2 = False
                        If iValueType = 1 Or iValueType = 2 Then

                            bHasV2 = True
                            v2 = calFormatConditions_calformula(oFc.SelectSingleNode("fm[@i=2]"), colBaseTs, ilc1, ilc2)
                            If colBaseTs = 3 And IsDate(v2) Then
                                v2 = CDate(v2)
                            ElseIf colBaseTs = 1 Then
                                If IsNumeric(v2) Then
                                    v2 = CDbl(v2)
                                Else
                                    v2 = 0
                                End If
                            End If

                        End If
                        ' When one side is empty and the other is 0, the joined text is "0" and v3
                        ' takes v4, so an empty cell compares equal to 0.
                        If CStr(v3) & CStr(v4) = "0" Then
                            v3 = v4
                        End If

                        ' The comparison is made only when all operands are dates or all are
                        ' numeric. Mixed operands never match.
                        If (IsDate(v3) AndAlso IsDate(v4)) AndAlso (Not bHasV2 OrElse (bHasV2 AndAlso IsDate(v2))) _
                            OrElse (IsNumeric(v3) AndAlso IsNumeric(v4)) AndAlso (Not bHasV2 OrElse (bHasV2 AndAlso IsNumeric(v2))) Then
                            ' For bt 2, the operands are converted through the publicCls helpers
                            ' before comparing.
                            If colBaseTs = 2 Then
                                If publicCls.IsInteger(v3) Then
                                    v3 = CInt(v3)
                                End If
                                If publicCls.IsDecimal(v3) Then
                                    v3 = CDbl(v3)
                                End If

                                If publicCls.IsInteger(v4) Then
                                    v4 = CInt(v4)
                                End If
                                If publicCls.IsDecimal(v4) Then
                                    v4 = CDbl(v4)
                                End If
                                If publicCls.IsInteger(v2) Then
                                    v2 = CInt(v2)
                                End If
                                If publicCls.IsDecimal(v2) Then
                                    v2 = CDbl(v2)
                                End If

                            End If

                            ' Operator codes: 1 between (inclusive), 2 not between, 3 equal, 4 not
                            ' equal, 5 greater, 6 less, 7 greater or equal, 8 less or equal.
                            Select Case iValueType
                                Case 1  '在...之间
                                    ' The empty-versus-0 rule also applies to the upper bound.
                                    If CStr(v2) & CStr(v4) = "0" Then
                                        v2 = v4
                                    End If
                                    oMatch = (v3 >= v4) And (v3 <= v2)
                                Case 3  '等于
                                    oMatch = (v3 = v4)
                                Case 5   '大于
                                    oMatch = (v3 > v4)
                                Case 7  '大于等于
                                    oMatch = (v3 >= v4)
                                Case 6  '小于
                                    oMatch = (v3 < v4)
                                Case 8  '小于等于
                                    oMatch = (v3 <= v4)
                                Case 2  '不在...之间
                                    If CStr(v2) & CStr(v4) = "0" Then
                                        v2 = v4
                                    End If
                                    ' Outside means strictly below v4 or strictly above v2.
                                    oMatch = (v3 < v4) Or (v3 > v2)
                                Case 4  '不等于
                                    oMatch = (v3 <> v4)
                            End Select
                        Else
                            oMatch = False
                        End If

                        If CBool(oMatch) Then
                            cId = oFc.GetAttribute("xl")
                            Exit For
                        End If
                    ElseIf Not oFc.GetAttribute("type") = String.Empty AndAlso oFc.GetAttribute("type") = 2 Then
                        ' Formula condition, evaluated with result type 4. A True Boolean, the
                        ' text "true" in any case, or numeric text above 0 counts as a match.
                        oMatch = calFormatConditions_calformula(oFc.SelectSingleNode("fm[@i=1]"), 4, ilc1, ilc2)
                        If TypeName(oMatch) = "Boolean" Then
                            If CBool(oMatch) Then
                                cId = oFc.GetAttribute("xl")
                                Exit For
                            End If
                        ElseIf TypeName(oMatch) = "String" Then
                            If oMatch.tolower = "true" Then
                                cId = oFc.GetAttribute("xl")
                                Exit For
                            End If
                            If IsNumeric(oMatch) AndAlso oMatch > 0 Then
                                cId = oFc.GetAttribute("xl")
                                Exit For
                            End If
                        End If
                    ElseIf Not oFc.GetAttribute("type") = String.Empty AndAlso oFc.GetAttribute("type") = 9 Then
                        ' Text condition on the t attribute, chosen by top: 0 contains, 1 does not
                        ' contain, 2 first character equals t, 3 last character equals t. A
                        ' non-numeric top skips this condition.
                        v3 = cRc("v")
                        cText = oFc.GetAttribute("t")
                        If Not IsNumeric(oFc.GetAttribute("top")) Then Continue For
                        If oFc.GetAttribute("top") = 0 Then
                            oMatch = IIf(InStr(CStr(v3), cText) > 0, True, False)
                        ElseIf oFc.GetAttribute("top") = 1 Then
                            oMatch = IIf(InStr(CStr(v3), cText) <= 0, True, False)
                        ElseIf oFc.GetAttribute("top") = 3 Then
                            oMatch = IIf(Right(CStr(v3), 1) = cText, True, False)
                        ElseIf oFc.GetAttribute("top") = 2 Then
                            ' Only one character of v is compared, so a t of more than one
                            ' character never matches for top 2 or 3.
                            oMatch = IIf(Left(CStr(v3), 1) = cText, True, False)
                        ElseIf String.IsNullOrEmpty(oFc.GetAttribute("top")) Then
                            oMatch = False
                        End If
                        If TypeName(oMatch) = "Boolean" Then
                            If CBool(oMatch) Then
                                cId = oFc.GetAttribute("xl")
                                Exit For
                            End If
                        End If
                    ElseIf Not oFc.GetAttribute("type") = String.Empty AndAlso oFc.GetAttribute("type") = 11 Then
                        ' For type 11, only a Boolean True result from the formula counts as a
                        ' match.
                        oMatch = calFormatConditions_calformula(oFc.SelectSingleNode("fm[@i=1]"), 4, ilc1, ilc2)
                        If TypeName(oMatch) = "Boolean" Then
                            If CBool(oMatch) Then
                                cId = oFc.GetAttribute("xl")
                                Exit For
                            End If
                        End If
                    ElseIf Not oFc.GetAttribute("type") = String.Empty AndAlso oFc.GetAttribute("type") = 10 Then
                        ' Type 10 matches an empty value.
                        v3 = cRc("v")
                        If String.IsNullOrEmpty(CStr(v3)) Then
                            oMatch = True
                            cId = oFc.GetAttribute("xl")
                            Exit For
                        End If
                        oMatch = False
                    ElseIf Not oFc.GetAttribute("type") = String.Empty AndAlso oFc.GetAttribute("type") = 13 Then
                        ' Type 13 matches any non-empty value.
                        v3 = cRc("v")
                        If Not String.IsNullOrEmpty(CStr(v3)) Then
                            oMatch = True
                            cId = oFc.GetAttribute("xl")
                            Exit For
                        End If
                        oMatch = False
                    End If
                Next

                ' The style is pushed and stored only when it differs from the cell's css, so an
                ' unchanged style sends nothing.
                If Not cRc.ContainsKey("css") OrElse cRc("css") <> cId Then
                    If Not arrResult Is Nothing Then PubWeb.PushCss(arrResult, iSh, ilc1, ilc2, cId)
                    PubWeb.appendProp(cRc, "css", cId)
                End If

                '公式结果为true/false时txt为空，在单元格符合格式条件的时候添加txt
                If TypeName(oMatch) = "Boolean" Then
                    ' oMatch comes from the last condition tried. On a match the value is
                    ' formatted again with moIfFormat, and txt is updated and pushed only when
                    ' getValByStyle returns True.
                    If CBool(oMatch) Then
                        If moIfFormat.getValByStyle(PubWeb.getProp(cRc, "fid", ""), cRc("v"), outstring) Then
                            cRc("txt") = outstring
                            If Not arrResult Is Nothing Then
                                PubWeb.PushV(arrResult, iSh, ilc1, ilc2, cRc("v"), outstring)
                            End If
                        End If
                    End If
                End If

            Next
        Next
    End Sub

    ''' <summary></summary>
    ''' <param name="oFmNode"></param>
    ''' <param name="iRcBaseType">若计算后的数值类型为datetime &amp; 不包含#则添加#</param>
    ''' <returns></returns>
    ''' <remarks>重载版本</remarks>
    Private Function calFormatConditions_calformula(ByVal oFmNode As XmlElement, ByVal iRcBaseType As Integer, ByVal r As Integer, ByVal c As Integer) As Object
        ' Evaluates one condition or validation formula for target cell (r, c) and returns the
        ' cleaned result text. Here the formula is the txt1 attribute, not a child element as in
        ' Calculate.
        Dim strfm As String = oFmNode.GetAttribute("txt1")
        Dim oPas As XmlNodeList = oFmNode.SelectNodes("pa")
        Dim oPa As XmlElement, oPc As XmlElement

        Dim strOldParamName As String
        Dim strParamValue As String
        Dim oFcSh As Integer

        Dim orNewParam As System.Collections.ArrayList
        Dim orr As System.Collections.ArrayList
        Dim rNewR As Integer
        Dim cStart As Integer
        Dim rEnd As Integer
        Dim cEnd As Integer


        Dim oRc As XmlElement
        ' The chain is fm to fc or dv to the group. The group's rng is the target range that
        ' getParamsRng offsets from.
        oRc = oFmNode.ParentNode.ParentNode.SelectSingleNode("rng")

        '建立参数字符串
        Dim strParams As String
        Dim oIsString As Integer = 0
        Dim oCell As Hashtable
        For Each oPa In oPas
            strOldParamName = oPa.InnerText
            oFcSh = oPa.GetAttribute("sh")
            ' The pc is looked up under this fm by the i of the pa.
            oPc = oFmNode.SelectSingleNode("pc[@i=" & oPa.GetAttribute("i") & "]")
            Dim formulaIsMergedR As Boolean = False, formulaIsMergedC As Boolean = False
            getParamsRng(oRc, oPc, r, c, rNewR, cStart, rEnd, cEnd, formulaIsMergedR, formulaIsMergedC)

            ' A placeholder of sheet 0 stays in the formula text.
            If oFcSh = 0 Then Continue For '指向自身跳过

            strParams = ""
            orNewParam = moArrV(oFcSh - 1)

            ' Unlike Calculate, the range gets no fallback when a shifted range passes the sheet's
            ' end, and no cells are left out.
            For iR As Integer = rNewR To rEnd
                orr = orNewParam(iR)
                For iC As Integer = cStart To cEnd
                    oCell = orr.Item(iC)
                    strParamValue = oCell("v")

                    oIsString = isString(oFcSh, iR, iC, moTsRoot)
                    ' Type 1 values follow the same number rules as in Calculate, including the 0
                    ' and empty-string comparisons.
                    If oIsString = 1 Then
                        If IsNumeric(strParamValue) Then
                            Dim sngDblParam As Double
                            sngDblParam = CDbl(strParamValue)
                            strParamValue = sngDblParam.ToString
                            If CDbl(strParamValue) < 0 Then strParamValue = "(" & strParamValue & ")"
                        ElseIf strParamValue <> "" Then
                            strParamValue = 0
                        End If
                        If InStr(strfm, strOldParamName & "=0") > 0 Then
                            If strParamValue = "" Then
                                strParamValue = 0
                            End If
                        End If
                        If InStr(strfm, strOldParamName & "=""""") > 0 Then
                            If strParamValue = "0" Then
                                strParamValue = """"""
                            End If
                        End If
                    ElseIf oIsString = 0 Then
                        '既不是字符也不是日期型
                        If IsNumeric(strParamValue) Then
                            ' For type 0, numbers are rewritten through Double with negatives in
                            ' parentheses. Outer parentheses are not removed, and dates get no #
                            ' delimiters here.
                            Dim sngDblParam As Double

                            sngDblParam = CDbl(strParamValue)
                            strParamValue = sngDblParam.ToString

                            If CDbl(strParamValue) < 0 Then
                                strParamValue = "(" & strParamValue & ")"
                            End If

                        Else
                            ' Other non-empty text is quoted as it stands.
                            If strParamValue <> "" Then strParamValue = """" & strParamValue & """"
                        End If
                    Else
                        ' For the other types, a date becomes a #...# literal, and other text is
                        ' quoted after PubWeb.instead.
                        If IsDate(strParamValue) Then
                            strParamValue = "#" & strParamValue & "#"
                        ElseIf strParamValue <> "" Then
                            strParamValue = """" & PubWeb.instead(strParamValue, 2) & """"
                        End If

                    End If


                    strParams += "," & strParamValue
                Next
            Next

            If strParams <> "" Then strParams = strParams.Substring(1)


            ' Every occurrence of the placeholder gets the comma-joined list.
            strfm = Replace(strfm, strOldParamName, strParams)
        Next


        '使用ESCalculator计算公式结果
        Dim oCal As ESCal10.Calculator = New ESCal10.CalculatorClass
        '替换ROW()，COLUMN()函数为一个数字，而Calculator是计算结果
        strfm = Replace(strfm, "ROW()", """" & r & """")
        strfm = Replace(strfm, "COLUMN()", """" & c & """")
        strfm = Replace(strfm, "row()", """" & r & """")
        strfm = Replace(strfm, "column()", """" & c & """")
        ' A formula without parameters that is itself date text gets # delimiters when the base
        ' type is 3, so a constant date bound reaches the calculator as a date.
        If oPas.Count = 0 Then
            If iRcBaseType = 3 And IsDate(strfm) And strfm.IndexOf("#") < 0 Then strfm = "#" & strfm & "#"
        End If
        Dim result As String = oCal.Calculate(strfm, CShort(iRcBaseType), False)
        oCal = Nothing
        ' The result is text. Callers convert it to Date, Double or Boolean as their base type
        ' needs.
        Return clearDblMarks(result, "cal")

    End Function


    ''' <summary>获取单元格的有效性信息</summary>
    ''' <param name="dvsAllNode">所有数据有效性节点</param>
    ''' <param name="sh">需要获取有效性的单元格sh值</param>
    ''' <param name="r">需要获取有效性的单元格r值</param>
    ''' <param name="c">需要获取有效性的单元格c值</param>
    ''' <param name="hResult">存放单元格的数据有效性信息，key：单元格的Id（sh_r_c），Value：dv节点</param>
    ''' <remarks></remarks>
    Public Sub getDataValidationByParam(ByVal dvsAllNode As XmlElement, ByVal sh As Integer, ByVal r As Integer, ByVal c As Integer, ByRef hResult As Hashtable)
        ' Builds hResult, which maps a cell id to a dvs group, in the same way as
        ' getFmtConditionByParam. The difference is that the first query accepts validations of
        ' any type whose range covers the cell.
        Dim strPath As String

        ' Selects groups whose sibling rng covers the cell, so a changed value is validated again.
        Dim oDvsRootList As XmlNodeList = dvsAllNode.SelectNodes("dvs[dv[../rng/@sh=" & sh & " and ../rng/@r1<=" & r & " and ../rng/@r2>=" & r & " and ../rng/@c1<=" & c & " and ../rng/@c2>=" & c & "]]")
        Dim oDvs As XmlElement
        For Each oDvs In oDvsRootList
            ' The first group found for a cell stays.
            Dim strKey As String = PubWeb.joinId(sh, r, c)
            If Not hResult.ContainsKey(strKey) Then hResult.Add(strKey, oDvs)
        Next

        ' Selects validation formula references that cover the cell in their base rectangle or in
        ' the rectangle extended to r2_n or c2_n.
        strPath = "dvs/dv/fm/pc[@sh='" & sh & "' and ("
        strPath = strPath & "(@r1<=" & r.ToString & " and @r2>=" & r.ToString & " and @c1<=" & c.ToString & " and @c2>=" & c.ToString & ")"
        strPath = strPath & " or (@r1<=" & r.ToString & " and @r2_n>=" & r.ToString & " and @c1<=" & c.ToString & " and @c2>=" & c.ToString & ")"
        strPath = strPath & " or (@r1<=" & r.ToString & " and @r2>=" & r.ToString & " and @c1<=" & c.ToString & " and @c2_n>=" & c.ToString & ")"
        strPath = strPath & ")]"
        oDvsRootList = dvsAllNode.SelectNodes(strPath)

        Dim oPc As XmlElement, oDv As XmlElement
        Dim rSh As Integer
        For Each oPc In oDvsRootList '遍历每一个包含指定单元格的fm/rcs节点找到相应的有效性信息并添加到hResult中

            ' The chain is pc to fm to dv to dvs, so oDv holds the dvs group.
            oDv = oPc.ParentNode.ParentNode.ParentNode

            Dim oRng As XmlElement = oDv.SelectSingleNode("rng")

            ' A multi-cell range is narrowed to the targets whose reference reads (r, c). A
            ' single-cell range is keyed directly.
            If CLng(oRng.GetAttribute("r2")) > CLng(oRng.GetAttribute("r1")) Or CLng(oRng.GetAttribute("c2")) > CLng(oRng.GetAttribute("c1")) Then
                rSh = oRng.GetAttribute("sh")
                Dim minR As Integer, maxR As Integer, minC As Integer, maxC As Integer
                getResultRng(oPc, oRng, r, c, minR, minC, maxR, maxC)

                For rR As Integer = minR To maxR
                    For rC As Integer = minC To maxC
                        Dim strKey As String = PubWeb.joinId(rSh, rR, rC)
                        If Not hResult.ContainsKey(strKey) Then hResult.Add(strKey, oDv)
                    Next
                Next
            Else
                Dim strKey As String = PubWeb.joinId(CInt(oRng.GetAttribute("sh")), CLng(oRng.GetAttribute("r1")), CLng(oRng.GetAttribute("c1")))
                If Not hResult.ContainsKey(strKey) Then hResult.Add(strKey, oDv)
            End If

        Next
    End Sub

    ''' <summary>应用单元格有效性</summary>
    ''' <param name="hCellAppDataValidation">待应用有效性的单元格集合</param>
    ''' <param name="arrResult">存放结果数据集</param>
    ''' <remarks></remarks>
    Public Sub appDataValidation(ByVal hCellAppDataValidation As Hashtable, Optional ByRef arrResult As Hashtable = Nothing)
        ' Each entry gives a cell id and a dvs group, and the group is validated for that cell
        ' only.
        Dim rSh As Int32, rR As Int32, rC As Int32
        Dim strKey As String

        Dim hDe As IEnumerator = hCellAppDataValidation.GetEnumerator()
        Dim oDvs As XmlElement
        While hDe.MoveNext()
            Dim de As Object = hDe.Current

            ' The sheet parsed from the key is not used, because calDataValidation reads it from
            ' the group's rng.
            strKey = de.key
            PubWeb.parseId(strKey, rSh, rR, rC)
            oDvs = de.value
            calDataValidation(oDvs, arrResult, rR, rC)
        End While

    End Sub


    ''' <summary>计算指定单元格的所有有效性并将符合条件的有效性xml串返回到arrResult中</summary>
    ''' <param name="oDvsNode">指定待计算的有效性节点</param>
    ''' <param name="arrResult">结果集，存放到用于客户端输出的结构中</param>
    ''' <param name="thisR">待应用的单元格行</param>
    ''' <param name="thisC">待应用的单元格列</param>
    ''' <remarks></remarks>
    Public Sub calDataValidation(ByVal oDvsNode As XmlElement, Optional ByRef arrResult As Hashtable = Nothing, Optional ByVal thisR As Integer = 0, Optional ByVal thisC As Integer = 0)
        ' Checks each cell of the group against its dv rules and sends one validation entry per
        ' unlocked cell to arrResult through PushDv.
        Dim isValid As Boolean = True  '用于设置是否有效
        Dim dvType As Excel.XlDVType '验证类型
        Dim alertStyle As Excel.XlDVAlertStyle
        Dim imeMode As Excel.XlIMEMode
        '获取主格式集第1个pc指向的主值,此值假定只有一个
        Dim cr As System.Xml.XmlElement = oDvsNode.SelectSingleNode("rng")
        ' iSh is the zero-based index of the 1-based sh of rng.
        Dim iSh As Int32 = cr.GetAttribute("sh") - 1
        Dim iR1 As Integer, iC1 As Integer
        Dim iR2 As Int32, iC2 As Int32
        ' A positive thisR limits the work to one cell. Otherwise the whole rng is processed.
        If thisR > 0 Then '计算单元格时
            iR1 = thisR : iR2 = thisR : iC1 = thisC : iC2 = thisC
        Else
            ' As in calFormatConditions, an absent r2 or c2 is written into the XML as a copy of
            ' r1 or c1.
            iR1 = CInt(cr.GetAttribute("r1")) : iC1 = CInt(cr.GetAttribute("c1")) : iR2 = iR1 : iC2 = iC1
            If Not cr.Attributes.GetNamedItem("r2") Is Nothing Then
                iR2 = CInt(cr.GetAttribute("r2"))
            Else
                cr.SetAttribute("r2", iR2)
            End If
            If Not cr.Attributes.GetNamedItem("c2") Is Nothing Then
                iC2 = CInt(cr.GetAttribute("c2"))
            Else
                cr.SetAttribute("c2", iC2)
            End If
        End If
        cr = Nothing

        Dim iV As Int32
        Dim strWholeText As String = String.Empty
        Dim strWholeformula As String = String.Empty, strDateText As String = String.Empty, strDateformula As String = String.Empty
        Dim ignoreBlank As Boolean = True, showInput As Boolean = False
        Dim showError As Boolean = False
        Dim oValueType As Object = Nothing
        Dim oValue2 As Object = Nothing
        Dim cRc As Hashtable
        Dim cv As Object = Nothing
        dvType = Excel.XlDVType.xlValidateInputOnly
        Dim orr As System.Collections.ArrayList = moArrV(iSh)
        Dim or2 As System.Collections.ArrayList
        For ilc1 As Integer = iR1 To iR2
            or2 = orr(ilc1)
            For ilc2 As Integer = iC1 To iC2
                cRc = or2(ilc2)

                ' A cell whose s is -3 or lower is skipped, and no entry is pushed for it.
                If CInt(cRc.Item("s")) <= -3 Then   '单元格锁定则不计算
                    Continue For
                End If

                Dim nBaseType As Integer = 0

                Dim oDvRootList As XmlNodeList = oDvsNode.SelectNodes("dv")

                ' Each dv is checked in turn. A failed type test sets isValid to False and ends
                ' the loop, so the remaining dv nodes are not checked.
                For Each oDV As XmlElement In oDvRootList
                    cv = cRc("v")
                    ' These attributes go unchanged to PushDv. After the loop they hold the values
                    ' of the last dv examined.
                    strDateformula = oDV.GetAttribute("it") : strDateText = oDV.GetAttribute("im")
                    alertStyle = CInt(oDV.GetAttribute("as")) : strWholeformula = oDV.GetAttribute("et") : strWholeText = oDV.GetAttribute("em")
                    ignoreBlank = oDV.GetAttribute("ib") : showInput = oDV.GetAttribute("si") : showError = oDV.GetAttribute("se")
                    imeMode = CInt(oDV.GetAttribute("ime"))
                    ' An empty t means any value, and no test is made.
                    dvType = IIf(oDV.GetAttribute("t") = "", Excel.XlDVType.xlValidateInputOnly, oDV.GetAttribute("t"))
                    If dvType = Excel.XlDVType.xlValidateInputOnly Then '任意值
                    ElseIf dvType = Excel.XlDVType.xlValidateWholeNumber Then '整数
                        ' The whole-number test uses publicCls.IsInteger on the raw value.
                        nBaseType = 1
                        If Not publicCls.IsInteger(cv) Then
                            isValid = False
                            Exit For
                        End If
                    ElseIf dvType = Excel.XlDVType.xlValidateDecimal Then '小数
                        ' A decimal must be numeric and is then compared as a Double.
                        nBaseType = 1
                        If Not IsNumeric(cv) Then
                            isValid = False
                            Exit For
                        Else
                            cv = CDbl(cv)
                        End If

                    ElseIf dvType = Excel.XlDVType.xlValidateDate Then

                        ' Dates and times must parse as dates and are then compared as Date
                        ' values.
                        nBaseType = 3
                        If Not IsDate(cv) Then
                            isValid = False
                            Exit For
                        Else

                            If IsDate(cv) Then cv = CDate(cv)

                        End If
                    ElseIf dvType = Excel.XlDVType.xlValidateTime Then

                        nBaseType = 3
                        If Not IsDate(cv) Then
                            isValid = False
                            Exit For
                        Else

                            If IsDate(cv) Then cv = CDate(cv)

                        End If
                    ElseIf dvType = Excel.XlDVType.xlValidateTextLength Then '文本长度
                        ' Text length compares the length of v's text, so "abcd" counts as 4.
                        nBaseType = 1
                        cv = CStr(cv).Length
                    ElseIf dvType = Excel.XlDVType.xlValidateList Then '序列
                    ElseIf dvType = Excel.XlDVType.xlValidateCustom Then '自定义
                        '可以在计算器中计算出结果
                    End If

                    iV = oDV.GetAttribute("op")
                    ' The bound formula is evaluated with nBaseType for this cell. oValueType is
                    ' assigned only when fm i=1 exists.
                    If Not (oDV.SelectSingleNode("fm[@i=1]") Is Nothing) Then oValueType = calFormatConditions_calformula(oDV.SelectSingleNode("fm[@i=1]"), nBaseType, ilc1, ilc2) '仅用于类型，数值，序列，自定义
                    ' Base type 3 turns date text into Date, and base type 1 turns text into
                    ' Double, with non-numeric text as 0.
                    If nBaseType = 3 And IsDate(oValueType) Then
                        oValueType = CDate(oValueType)
                    ElseIf nBaseType = 1 Then
                        If IsNumeric(oValueType) Then
                            oValueType = CDbl(oValueType)
                        Else
                            oValueType = 0
                        End If
                    End If

                    ' Comparisons are made only for whole number, decimal, date, time and text
                    ' length rules, with the same operator codes as condition formats.
                    If dvType = Excel.XlDVType.xlValidateWholeNumber OrElse dvType = Excel.XlDVType.xlValidateDate _
                        OrElse dvType = Excel.XlDVType.xlValidateDecimal OrElse dvType = Excel.XlDVType.xlValidateTextLength _
                        OrElse dvType = Excel.XlDVType.xlValidateTime Then
                        ' Only between and not between read the second bound, from formula fm i=2.
                        If iV = 1 Or iV = 2 Then
                            If Not oDV.SelectSingleNode("fm[@i=2]") Is Nothing Then oValue2 = calFormatConditions_calformula(oDV.SelectSingleNode("fm[@i=2]"), nBaseType, ilc1, ilc2) '用于数值
                            If nBaseType = 3 And IsDate(oValue2) Then
                                oValue2 = CDate(oValue2)
                            ElseIf nBaseType = 1 Then
                                If IsNumeric(oValue2) Then
                                    oValue2 = CDbl(oValue2)
                                Else
                                    oValue2 = 0
                                End If
                            End If

                        End If


                        ' An empty value compared with a bound of 0 takes the bound, so it counts
                        ' as equal to 0.
                        If CStr(cv) & CStr(oValueType) = "0" Then
                            cv = oValueType
                        End If
                        Select Case iV
                            Case 1  '在...之间
                                ' The empty-versus-0 rule also applies to the upper bound.
                                If CStr(oValue2) & CStr(oValueType) = "0" Then
                                    oValue2 = oValueType
                                End If
                                isValid = (cv >= oValueType) And (cv <= oValue2)
                            Case 3  '等于
                                isValid = (cv = oValueType)
                            Case 5   '大于
                                isValid = (cv > oValueType)
                            Case 7  '大于等于
                                isValid = (cv >= oValueType)
                            Case 6  '小于
                                isValid = (cv < oValueType)
                            Case 8  '小于等于
                                isValid = (cv <= oValueType)
                            Case 2  '不在...之间
                                If CStr(oValue2) & CStr(oValueType) = "0" Then
                                    oValue2 = oValueType
                                End If
                                isValid = (cv < oValueType) Or (cv > oValue2)
                            Case 4  '不等于
                                isValid = (cv <> oValueType)
                        End Select

                    ElseIf dvType = Excel.XlDVType.xlValidateInputOnly OrElse dvType = Excel.XlDVType.xlValidateList Then
                    ElseIf dvType = Excel.XlDVType.xlValidateCustom Then
                        ' For a custom rule, the formula result converted to Boolean decides
                        ' validity.
                        isValid = CBool(oValueType)
                    End If

                Next

                ' isValid is a Boolean, so PushDv runs for each unlocked cell, with the zero-based
                ' sheet, the last dv's settings and the validity.
                If TypeName(isValid) = "Boolean" Then
                    PubWeb.PushDv(arrResult, iSh, ilc1, ilc2, strDateformula, strDateText, CByte(alertStyle), strWholeformula, strWholeText, ignoreBlank, showInput, showError, CByte(imeMode), isValid)
                End If

            Next
        Next

    End Sub

End Class
