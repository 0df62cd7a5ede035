' Grows and shrinks the record rows or columns of a book's form tables and keeps three views in
' step. Those views are the template XML in moTpRoot, which ESRuleAgent rewrites and which is then
' reloaded; the per-sheet cell arrays in moArrV, whose cell hashtables carry rowSpan/colSpan
' anchors and mr/mc offsets from those anchors; and the formulas, which are recalculated last.
' expandForm is the hub: Rule_insBatch calls it once per batch, and InsRCOnOpenCase_ calls it to
' grow tables to their database row count. It passes the array work to expandArrV0_R or
' expandArrV0_C, which use the setMerge helpers to widen merges over the new cells. delRC runs the
' reverse path, trimming the template and the array, and the array always keeps at least two
' records.
Option Strict Off
Option Explicit On

Imports System.Xml

Imports ESCommon
Imports ESCore11

Partial Public Class BaseBook


       '将一个大批次的插入项分解成 一个个批次项 ，并将表记录数扩证到与相应的批次数相同
       Friend Sub Rule_insBatch(ByRef t As xlTable, ByVal insBatch As String)
           Dim aIntV As Object
           Dim OldSheetIndex As Object
           aIntV = Split(insBatch, ",")

           Dim RecNumNeed As Long
           Dim lTmp As Long
           Dim lNum As Long
           Dim idxBatch As Integer

           Dim iBatch As Long
           Dim iEndRow As Long
           Dim iRow As Long


           Dim iRowSum As Long
           Dim row1Base As Long
           Dim newRn As Long
           Dim fld As xlField
           Dim rng As xlRng
           Dim fldIdx As Integer

           Dim tNode As Xml.XmlElement
           Dim sh As Object
           Dim nFieldNum As Object
           Dim f1 As Long



           RecNumNeed = UBound(aIntV)											'根据单元格文本中，插入项，得到需要的表记录数

           tNode = moTsNode.SelectSingleNode("t[@i='" & t.tabId & "']")

           ' iRowSum counts the records inserted by earlier batches, so each later batch start is
           ' pushed down by that many.
           iRowSum = 0
           '逐个分批次处理
           For idxBatch = 0 To UBound(aIntV)
               ' Each comma item must be "batch:count" with numeric parts, or CLng raises.
               iBatch = CLng(Split(aIntV(idxBatch), ":")(0))
               iEndRow = CLng(Split(aIntV(idxBatch), ":")(1))

               ' Worked example for a horizontal table with r1=10 and insBatch "2:3,5:1". The
               ' first batch copies from 10+2-1+0=11 and inserts 3. The second batch copies from
               ' 10+5-1+3=17 and inserts 1, and iRowSum ends at 4.
               row1Base = iIf(t.Style = CESEnum_TabStyle.TabStyle_HorzTable, t.rng.r1, t.rng.c1) + iBatch - 1 + iRowSum						'获取该批次之后的增加的相对第一行
               tNode = moTsNode.SelectSingleNode("t[@i='" & t.tabId & "']")
               ' New records keep the copied content (insertBlankRow False), and formulas are
               ' recalculated after each batch (CallOnOpenCase False).
               expandForm(CType(iIf(t.Style = CESEnum_TabStyle.TabStyle_HorzTable, CObj("r"), CObj("c")), String), iEndRow, row1Base, tNode, False, False)		'扩展一个记录到批次记录数

               iRowSum = iRowSum + iEndRow

           Next

           ' Nothing was inserted, either because the list is empty or because every count was
           ' zero, so merges are left alone.
           If iRowSum = 0 Then Exit Sub

           t.MaxRn = t.MaxRn + iRowSum

           '开始遍历所有记录行，并合并批次行的字段单元格
           iBatch = CLng(Split(aIntV(0), ":")(0))
           newRn = UBound(aIntV)
           f1 = CLng(Split(aIntV(newRn), ":")(0))
           iRow = 0
           lTmp = 0
           Do While iRow <= newRn										'循环遍历所有批次
               iBatch = CLng(Split(aIntV(iRow), ":")(0))

               ' lNum is the merge length measured from this batch's start. It is the larger of
               ' the table's remaining records and the span from this batch to the last batch
               ' start plus all inserted rows. With the example above, for batch 2 the second term
               ' is 5-2+1+4=8.
               lNum = Math.Max(t.RecNum - iBatch + 1, Split(aIntV(newRn), ":")(0) - iBatch + 1 + iRowSum)
               '从最小批次前一行开始，按最大记录数，合并每个字段单元格

               For fldIdx = 1 To t.fieldNum
                   fld = t(fldIdx)
                   If fld.isMerge Then
                       ' Each merged field range is unmerged and then merged again, so the merge
                       ' is rebuilt over the lengthened records.
                       rng = GetXlRngOnFld_(fld, t.Style, lNum, iBatch, 0, 1)
                       xl_UnMerge(rng, t.Style)
                       xl_setMerge(rng, t.Style)
                   End If
               Next

               iRow = iRow + 1
           Loop

       End Sub


       ' 可以一次性地向表中插入相同的空行来扩展表单记录，常常用于时间序列等数据
       Public Sub expandForm(ByVal insertFlag As String, ByVal insertRowNum As Integer, ByVal CopyFromRc As Integer, _
        ByVal tNode As Xml.XmlElement, Optional ByVal insertBlankRow As Boolean = True, Optional ByVal CallOnOpenCase As Boolean = False)
           Dim sh As Integer
           Dim ESAgent As ESCore11.ESRuleAgent
           Dim tabID As String
           Dim sNewDom As String
           Dim sPtInnerXML As String
           Dim MaxNum As Integer
           Dim CopyFromrow As Int32
           Dim lastRc As Boolean

           ' The sheet attribute is one-based; sh is the zero-based index into moArrV, and sh+1 is
           ' passed back to the formula step.
           sh = tNode.GetAttribute("sh") - 1
           ESAgent = New ESCore11.ESRuleAgentClass
           tabID = tNode.GetAttribute("i")
           sPtInnerXML = moTpRoot.OuterXml
           sNewDom = ""
           lastRc = False

           Dim f As Xml.XmlElement
           ' MaxNum is the last row or column of the table. For fixed tables it comes from the
           ' table node, otherwise from the first field with hm=0.
           If tNode.GetAttribute("s") = CESEnum_TabStyle.TabStyle_FixTable Or tNode.GetAttribute("s") = CESEnum_TabStyle.TabStyle_FixTable Then
               MaxNum = tNode.GetAttribute(insertFlag & "2")
           Else
               f = tNode.SelectSingleNode("f[@hm=0]")
               MaxNum = f.GetAttribute(insertFlag & "2")
               f = Nothing
           End If

           ' A zero position means "copy from the record before the last one", so with MaxNum=10
           ' copying starts from 9.
           If CopyFromRc = 0 Then
               CopyFromRc = MaxNum - 1
           End If
           ' lastRc marks a copy taken from the very last row or column, and the agent gets that
           ' flag.
           If CopyFromRc = MaxNum Then lastRc = True

           moDebug.Append("ExpandTableForWeb", False, True)

           CopyFromrow = CopyFromRc
           ' The agent gets the position after the base record, capped at MaxNum. With MaxNum=10,
           ' base 9 becomes 10, and base 10 stays 10.
           If CopyFromrow < MaxNum Then CopyFromrow = CopyFromrow + 1
           If Not ESAgent.ExpandTableForWeb(sPtInnerXML, CInt(tabID), sNewDom, msPrintProp, insertRowNum, insertFlag, CopyFromrow, lastRc) Then
           End If
           moDebug.Append("ExpandTableForWeb", True, True)
           ESAgent = Nothing

           ' The string in sPtInnerXML after the agent call becomes the whole template document,
           ' and loadRoot re-reads it from the new root element.
           moTpRoot.OwnerDocument.LoadXml(sPtInnerXML)
           moTpRoot = moTpRoot.OwnerDocument.DocumentElement
           Call loadRoot(moTpRoot)

           moDebug.Append("expandArrV0", False, True)
           If insertFlag = "r" Then
               ' The cell array is grown from the original base position, not from the shifted
               ' CopyFromrow.
               Call expandArrV0_R(moArrV(sh), CopyFromRc, insertRowNum, insertBlankRow)
           Else
               Call expandArrV0_C(moArrV(sh), CopyFromRc, insertRowNum, insertBlankRow)
           End If
           moDebug.Append("expandArrV0", True, True)

           '扩展表后，再根据新的行列数，重新计算所有公式
           moDebug.Append("calFormulasOnExpened", False, True)
           ' When called while opening a case, formula recalculation is skipped here. The
           ' recalculation starts at the first inserted position, using the same cap as
           ' CopyFromrow.
           If Not CallOnOpenCase Then
               Call calFormulasOnExpened(True, insertFlag, IIf(CopyFromRc < MaxNum, CopyFromRc + 1, CopyFromRc), insertRowNum, sh + 1)
           End If
           moDebug.Append("calFormulasOnExpened", True, True)

       End Sub

       ''' <summary>
       ''' Copies every field's range and edit style from the f elements of moTsNode into the field
       ''' objects. Each table's record bounds and RecNum are taken from the first of its fields
       ''' met, which tabstr tracks as a comma list of table names. Only horizontal and vertical
       ''' tables get new bounds.
       ''' </summary>
       Private Sub AdjustXlDtRngFromXml()
           Dim oFNode As Xml.XmlElement
           Dim fld As xlField
           Dim tabstr As String = ""
           Dim t As xlTable
           For Each oFNode In moTsNode.GetElementsByTagName("f")

               fld = m_oTabs.GetFld(oFNode.GetAttribute("i"))
               fld.rng.setRng(oFNode.GetAttribute("r1"), oFNode.GetAttribute("c1"), oFNode.GetAttribute("r2"), oFNode.GetAttribute("c2"), -1)
               fld.EditStyle = oFNode.GetAttribute("s")

               t = fld.Parent
               If Not f_itemExists(t.LocalName, tabstr, ",") Then
                   f_appItemToList(t.LocalName, tabstr, ",")
                   If t.Style = CESEnum_TabStyle.TabStyle_HorzTable Then
                       t.rng.r1 = fld.rng.r1
                       t.rng.r2 = fld.rng.r2
                       t.RecNum = t.rng.r2 - t.rng.r1 + 1
                   ElseIf t.Style = CESEnum_TabStyle.TabStyle_VertTable Then
                       t.rng.c1 = fld.rng.c1
                       t.rng.c2 = fld.rng.c2
                       t.RecNum = t.rng.c2 - t.rng.c1 + 1
                   End If
               End If
           Next

       End Sub

       ''' <summary>
       ''' Grows each horizontal or vertical table so its record count matches the number of
       ''' database rows whose kk equals this book's key. dDa(1) carries that key as the query
       ''' parameter.
       ''' </summary>
       Private Sub InsRCOnOpenCase_()
           Dim numOfExistRows As Integer
           Dim sSql As String
           Dim iToInsRc As Integer
           Dim baseRc As Integer
           Dim sh As Integer
           Dim oTbNode As Xml.XmlElement
           Dim rs As IRecordset

           Dim tabs As Integer
           tabs = m_oTabs.Count
           Dim t As xlTable
           Dim dDa(1) As CESType_dbCol
           DBPub.SetDbCol(dDa(1), thisBook.kk, "kk", CESEnum_DataType.DataType_String, False, "=", False, False)
           Dim i As Integer
           For i = 1 To tabs
               t = m_oTabs.item(i)
               If t.Style = CESEnum_TabStyle.TabStyle_HorzTable Or t.Style = CESEnum_TabStyle.TabStyle_VertTable Then
                   sSql = "select count(*) as num from " + t.LocalName + " where kk=? "
                   rs = m_oDba.ExecQuery(sSql, dDa)
                   numOfExistRows = rs.Fields(0)
                   ' Only a shortfall is handled. For example, RecNum 3 with 8 stored rows inserts
                   ' 5 records, and a table that already has enough records is left unchanged.
                   iToInsRc = numOfExistRows - t.RecNum
                   If iToInsRc > 0 Then
                       baseRc = IIf(t.Style = CESEnum_TabStyle.TabStyle_HorzTable, t.rng.r2, t.rng.c2)
                       ' The condition holds only when RecNum > 2, and then copying starts from
                       ' the record before the last one. Example: r2=7 gives baseRc=6.
                       If 1 < t.RecNum And t.RecNum > 2 Then baseRc = baseRc - 1
                       oTbNode = moTsNode.SelectSingleNode("t[@i='" & t.tabId & "']")
                       ' New records are blank, and CallOnOpenCase True stops expandForm from
                       ' recalculating formulas.
                       Call expandForm(IIf(t.Style = CESEnum_TabStyle.TabStyle_HorzTable, "r", "c"), iToInsRc, baseRc, oTbNode, True, True)
                   End If
               End If
           Next

       End Sub

#Region "扩展增加表单记录行列，并重新计算相关单元格的合并需求"
       ''' <summary>
       ''' arrTab is the sheet's list of rows, each a list of cell hashtables. A prepared copy of
       ''' row baseRC is inserted insertNum times directly below it. Column 0 is cloned but is not
       ''' blanked or merge-adjusted, because the loop starts at 1.
       ''' </summary>
       Private Sub expandArrV0_R(ByRef arrTab As ArrayList, ByVal baseRC As Integer, ByVal insertNum As Integer, Optional ByVal insertBlankRow As Boolean = True)

           Dim i As Integer
           Dim ir As Integer
           Dim cellInf As Hashtable
           Dim arrR0 As ArrayList
           Dim arrR1 As ArrayList
           Dim arrRNew As ArrayList
           Dim aryTmp() As String
           Dim ss As String
           Dim nNums, j, k As Integer

           nNums = insertNum
           ir = baseRC
           ir = ir + 1
           ss = ""
           arrR0 = arrTab.Item(baseRC)
           arrR1 = CloneObject(arrR0, 1)
           For i = 1 To arrR1.Count - 1
               cellInf = arrR1.Item(i)

               ' ss collects the column indexes already covered by a merge, so a wide merged cell
               ' is widened only once.
               If Not f_itemExists(i, ss, ",") AndAlso (cellInf.ContainsKey("rowSpan") OrElse cellInf.ContainsKey("mr")) Then

                   Call expandArrV0_setMergeR(cellInf, arrTab, arrR0, arrR1, ss, baseRC, i, nNums)
               End If

               ' Blanking clears the value and text, drops src, and restores the saved style over
               ' a cantEdit style.
               If insertBlankRow Then
                   cellInf.Item("v") = ""
                   appendProp(cellInf, "txt", "")
                   removeProp(cellInf, "src")
                   If cellInf.ContainsKey("sOld") AndAlso cellInf.Item("s") = editStyle.cantEdit Then appendProp(cellInf, "s", cellInf.Item("sOld"))
               End If
           Next
           If ss.Length > 0 Then
               aryTmp = ss.Split(",".ToCharArray)
               j = aryTmp.Length
           End If
           ' All copies are inserted at the same index in descending order, so copy k lands k rows
           ' below the base and gets mr raised by k. For example, a base mr of 1 with 3 copies
           ' gives 2, 3 and 4.
           For i = nNums To 1 Step -1

               arrRNew = CloneObject(arrR1, 1)
               If j > 0 Then
                   For k = 0 To j - 1
                       cellInf = CType(arrRNew.Item(CInt(aryTmp(k))), Hashtable)
                       cellInf.Item("mr") = cellInf.Item("mr") + i						'带合并属性的被扩展单元格，增加对应的行合并属性
                   Next
               End If
               arrTab.Insert(ir, arrRNew)
           Next
       End Sub

       ''' <summary>
       ''' Inserts insertNum copies of each row's cell at baseRC directly to its right. Each copy
       ''' goes through the same merge and blanking steps as the row version; ss here collects the
       ''' anchor rows whose colSpan has already been widened.
       ''' </summary>
       Private Sub expandArrV0_C(ByRef arrTab As ArrayList, ByVal baseRC As Integer, ByVal insertNum As Integer, Optional ByVal insertBlankRow As Boolean = True)
           Dim arrTrOld As ArrayList
           Dim arrTr As ArrayList
           Dim i As Integer
           Dim ir As Integer
           Dim oCell As Hashtable
           Dim oCellOld As Hashtable
           Dim ss As String
           Dim ScolSpan As Hashtable
           Dim c As Integer
           Dim ifChangeC As Boolean
           c = baseRC
           c = c + 1
           ss = ""
           ir = -1
           For Each arrTrOld In arrTab
               ir = ir + 1
               ifChangeC = False

               oCell = CloneObject(arrTrOld.Item(baseRC), 1)
               If oCell.ContainsKey("colSpan") OrElse oCell.ContainsKey("mc") OrElse oCell.ContainsKey("mr") Then
                   '如果发现列被扩展单元格，该行其他有合并属性的单元格，用需要将新增列增加到其单元格中。
                   ifChangeC = expandArrV0_setMergeC(oCell, arrTab, arrTrOld, ss, ir, baseRC, insertNum)
               End If
               If insertBlankRow Then
                   oCell.Item("v") = ""
                   appendProp(oCell, "txt", "")
                   removeProp(oCell, "src")
                   '如果单元格有原始式样保留值，则用它来恢复该式样。
                   If oCell.ContainsKey("sOld") AndAlso oCell.Item("s") = editStyle.cantEdit Then appendProp(oCell, "s", oCell.Item("sOld"))
               End If
               For i = insertNum To 1 Step -1
                   oCellOld = CloneObject(oCell, 1)
                   ' As with rows, descending insertion at one index gives the k-th new cell an mc
                   ' raised by k.
                   If ifChangeC Then oCellOld.Item("mc") = oCellOld.Item("mc") + i  '如果该行扩展单元格处于合并列范围，将新增单元格计入合并列范围中
                   arrTrOld.Insert(c, oCellOld)
               Next

           Next
       End Sub

       '将新增加的行列增加合并到相关单元格的合并属性中。
       Private Sub expandArrV0_setMergeR(ByRef oCell As Hashtable, ByRef arrTab As ArrayList, ByRef arrTrOld As ArrayList, ByRef arrTrBase As ArrayList, ByRef sC As String, ByVal r As Integer, ByVal c As Integer, ByVal insNum As Integer)
           Dim i, iMrTrNum, iRackAtC, j As Integer
           Dim oMrTr, ScolSpan As Hashtable
           Dim oMergeTd As Hashtable

           ' This column was already handled through the anchor of a wider merge.
           If f_itemExists(c, sC, ",") Then Exit Sub
           ' If the base cell is itself the anchor, the anchor stays in the original row, and the
           ' copy loses rowSpan and becomes non-editable so no copy acts as a second anchor.
           ' Otherwise the anchor is found mr rows above.
           If oCell.ContainsKey("rowSpan") Then
               oMrTr = arrTrOld(c)
               oCell.Remove("rowSpan")
               appendProp(oCell, "s", editStyle_old.noEdit)
           Else
               oMrTr = arrTab.Item(r - oCell("mr"))(c)
           End If
           oMrTr.item("rowSpan") = oMrTr.item("rowSpan") + insNum										'将单元格行属性增加扩展行数
           iRackAtC = getProp(oMrTr, "colSpan", 1) - 1										'扩展列被跨越的列数
           ' Copies of an anchor get mr=0 across the anchor's full width, so the caller's per-copy
           ' increment yields offsets 1, 2 and so on.
           If Not oCell.ContainsKey("mr") Then
               For i = 0 To iRackAtC
                   appendProp(arrTrBase.Item(c + i), "mr", 0)	' For Web			'带合并属性的被扩展单元格，增加对应的行合并属性
               Next
           End If
           If sC.Length > 0 Then sC = sC & ","
           sC = sC & c
           '对被跨越的混合行,每个列增加被扩展而产生的行合并属性
           For i = 1 To iRackAtC
               sC = sC & "," & c + i
           Next
           ' This counts the original rows below the base that stay inside the merge. Each of them
           ' moves insNum rows further from the anchor. Example: an anchor at row 4 with rowSpan
           ' 4, base row 5 (mr 1), and 2 inserts. rowSpan becomes 6, and 6-1-1-2=2 rows (6 and 7)
           ' get mr raised by 2.
           iMrTrNum = oMrTr.item("rowSpan") - oCell("mr") - 1 - insNum				'需要在属性中增加行合并属性的行数

           For i = 1 To iMrTrNum
               For j = 0 To iRackAtC
                   oMergeTd = arrTab.Item(r + i)(c + j)					'带合并属性的被扩展单元格，增加对应的行合并属性
                   oMergeTd.item("mr") = oMergeTd.item("mr") + insNum
               Next
           Next
       End Sub

       '将新增加的列增加合并到相关单元格的合并属性中。
       Private Function expandArrV0_setMergeC(ByRef oCell As Hashtable, ByRef arrTab As ArrayList, ByRef arrTrOld As ArrayList, ByRef sR As String, ByVal r As Integer, ByVal c As Integer, ByVal insNum As Integer) As Boolean

           Dim ScolSpan As Hashtable
           Dim Mc As Integer
           Dim i As Integer
           Dim oMgT As Hashtable
           Mc = r

           If oCell.ContainsKey("colSpan") Then
               ScolSpan = arrTrOld.Item(c)
               oCell.Remove("colSpan")
               appendProp(oCell, "s", editStyle_old.noEdit)
           Else
               Mc = r - getProp(oCell, "mr", 0)
               ScolSpan = arrTab.Item(Mc)(c - getProp(oCell, "mc", 0))
               If Not ScolSpan.ContainsKey("colSpan") Then Return False
           End If
           ' An anchor spanning several rows is reached once per row. sR records its row, so
           ' colSpan grows only once.
           If Not f_itemExists(Mc, sR, ",") Then
               ScolSpan.item("colSpan") = ScolSpan.item("colSpan") + insNum										'将单元格行属性增加扩展列数

               If sR.Length > 0 Then sR = sR & ","
               sR = sR & Mc						' For Web
           End If
           If Not oCell.ContainsKey("mc") Then
               appendProp(oCell, "mc", 0)
           End If
           Dim iMcTnum As Integer
           iMcTnum = ScolSpan.item("colSpan") - oCell("mc") - 1 - insNum		'为了保持兼容NETONE中生成的中间页,将"mc"增加到colspan>2的td中时,增加的td中的"mc"减1

           ' Cells to the right of the base that stay in the merge shift by insNum. Example: an
           ' anchor at column 2 with colSpan 3, base column 3 (mc 1), and 2 inserts. colSpan
           ' becomes 5, and one cell (column 4) has mc go from 2 to 4.
           For i = 1 To iMcTnum
               oMgT = arrTrOld.Item(c + i)
               oMgT("mc") = oMgT("mc") + insNum
           Next
           Return True
       End Function
#End Region

#Region "删除行列"
       '*******************************************************************************************************************
       '************删除行列
       '*******************************************************************************************************************
       Public Sub delRC(ByVal insertFlag As String, ByRef delNum As Integer, Optional ByRef baseRc As Integer = 0,
                        Optional ByRef f As xlField = Nothing,
                        Optional ByVal sh As Integer = 0, Optional ByVal r As Integer = 0, Optional ByVal c As Integer = 0)
           Dim trsAry() As Object
           Dim trs As xlRng
           Dim ir As Integer
           Dim ib As Integer
           Dim minUp As Integer
           Dim minDown As Integer
           Dim tNode As Xml.XmlElement
           Dim fNode As Xml.XmlElement
           Dim ExtraClrRowS As String
           Dim p1 As Integer
           Dim p2 As Integer
           Dim pt As Integer

           If f Is Nothing Then
               Dim aryPath() As String = {"t/f[@sh='", sh + 1, "' and @r1<=", r, " and ", r, "<=@r2 and @c1<=", c, " and ", c, "<=@c2 ]"}

               fNode = moTsNode.SelectSingleNode(String.Concat(aryPath))
               tNode = fNode.ParentNode
               f = m_oTabs.GetFld(fNode.GetAttribute("i"))
           Else
               fNode = moTsNode.SelectSingleNode("t/f[@i=" & f.fldId.ToString & "]")
               tNode = fNode.ParentNode
               sh = tNode.GetAttribute("sh") - 1
           End If

           ' p1..p2 is the table's record span. For enumeration tables the span comes from the
           ' first field with hm=0 instead.
           p1 = tNode.GetAttribute(insertFlag & "1")
           p2 = tNode.GetAttribute(insertFlag & "2")
           If tNode.GetAttribute("s") = CESEnum_TabStyle.TabStyle_Enumeration Then
               Dim ff As Xml.XmlElement
               ff = tNode.SelectSingleNode("f[@hm=0]")
               p1 = ff.GetAttribute(insertFlag & "1")
               p2 = ff.GetAttribute(insertFlag & "2")
               ff = Nothing
           End If


           If baseRc < p1 Then baseRc = p1

           ' The count is cut to what remains up to p2. For example, p2=8 and baseRc=6 allow at
           ' most 3.
           If p2 - baseRc + 1 < delNum Then delNum = p2 - baseRc + 1

           ' A two-record table is never trimmed in the template.
           If p2 - p1 + 1 = 2 Then
           Else
               '往前删除行两行，以保证删除的行中有一行扩展行,才可以保持TR在扩展情况下的正确加载。
               '不可以删除两行
               ir = baseRc
               ib = delNum
               '要删的第一行是标题行，第一行不要
               If ir = p1 Then
                   ir = ir + 1
                   If p2 - ir + 1 < ib Then ib = p2 - ir + 1
               End If
               '所删的行仅剩一行时，向前推一行
               If p2 - ir + 1 = ib Then
                   If ir = p1 + 1 Then
                       ib = ib - 1
                   Else
                       ir = ir - 1
                   End If
               End If
               '只剩一行时，使其向上推一行删除
               If ib <= 0 Then GoTo continueOn
               Call delRc_procTp(insertFlag, tNode, ir, ib, msPrintProp)
           End If
continueOn:

           ir = baseRc
           ' minUp never removes more than all but two records from the array. Rows at the edges
           ' that should still go are cleared instead.
           minUp = Math.Min(delNum, p2 - p1 + 1 - 2)
           minDown = 0
           pt = 0
           ' minDown (the first row) and pt (p2-minUp) name the rows to clear. With the example
           ' above, minUp=4, and the clear list is "3,4".
           If ir = p1 Then
               If minUp < delNum Then
                   minDown = p1
               End If
           End If
           If baseRc + delNum - 1 >= p2 Then
               If ir <= p1 + 1 Then
                   pt = p2 - minUp

               End If
           End If
           If insertFlag = "r" Then
               delRowInArrV(sh, ir, minUp)
           Else
               delColInArrV(sh, ir, minUp)
           End If
           If minDown > 0 OrElse pt > 0 Then
               ExtraClrRowS = IIf(minDown > 0, minDown, "") & _
                               IIf(minDown > 0 AndAlso pt > 0, ",", "") & IIf(pt > 0, pt, "")

               clearRow(f, ExtraClrRowS)
           End If


           Dim tabid As String
           tabid = tNode.GetAttribute("sh")

           ' Formulas are recalculated as a deletion, using the clamped start, the count actually
           ' removed, and the one-based sheet number.
           Call calFormulasOnExpened(False, insertFlag, ir, minUp, tabid)
       End Sub

#End Region

End Class
