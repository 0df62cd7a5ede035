' Builds and updates the per-cell property hashtables in moArrV, indexed by sheet, row and column,
' from the template's table XML, and records each change in mhResult for the front end.
' ProcCellInTab_ walks each table's field nodes. It stamps field properties on cells through
' ProcCellInTab_setAtt_ and then merges ranges with setMergeCell, while ProcCellDataValidation
' copies validation settings onto cell ranges. ProcOneCell_ assigns one cell's value:
' ProcOneCell_SetV_ normalizes and stores it and queues dependent formulas, then ProcOneCell_
' adjusts lock or dropdown style and the display text. expandForm inserts rows or columns through
' the ESRuleAgent engine, reloads the template and grows moArrV, and Rule_insBatch repeats this
' for several positions and re-merges merged fields.
Option Strict Off
Option Explicit On
Imports System.Xml
Imports MidaTo.ESWeb10.inc

Partial Public Class BaseBook

    '2007-02-06  Increase the variable object moCalculator to BaseBook class.

    Private Sub setMergeCell(ByVal sheetNo As Integer, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer)
        ' Merges the rectangle r1..r2 by c1..c2 on a 0-based sheet. The top-left cell keeps its
        ' value and gains rowSpan/colSpan, and every other cell becomes a follower with style -5,
        ' no value or text, and mr/mc offsets back to the master. A master whose style is
        ' VisibitiHidden is left untouched. Example: r1=2, c1=3, r2=3, c2=4 gives the master
        ' rowSpan 2 and colSpan 2; (2,4) gets mc=1, (3,3) gets mr=1, and (3,4) gets both.
        Dim oAr As Object
        Dim aSheet As ArrayList
        Dim aRow As ArrayList
        Dim i As Integer
        Dim j As Integer
        Dim C As Integer
        Dim cell1 As Hashtable
        Dim Cell As Hashtable
        Dim iRows As Integer
        oAr = moArrV.Item(sheetNo)
        cell1 = oAr.item(r1).item(c1)
        If cell1.ContainsKey("s") Then
            If cell1("s") = editStyle.VisibitiHidden Then
                Return
            End If
        End If
        If (r2 > r1) Then appendProp(cell1, "rowSpan", r2 - r1 + 1)
        If (c2 > c1) Then appendProp(cell1, "colSpan", c2 - c1 + 1)
        '总之，只要单元格是合并过的，无论是合并的主单元格，还是后继的。
        '它的txt值，都要修改，方便前端显示，以后重新设计数据结构后，将作本质修改。
        If Not mhResult Is Nothing Then
            ' The master is reported with its current v, txt and css, so callers set those before
            ' merging, as ProcCellInTab_ does.
            PushMerge(mhResult, sheetNo, r1, c1, CStr(getProp(cell1, "v", "")), CStr(getProp(cell1, "txt", "")), "", r2 - r1 + 1, c2 - c1 + 1, CStr(getProp(cell1, "css", "")))
        End If
        aSheet = moArrV.Item(sheetNo)
        For i = 0 To r2 - r1
            iRows = r1 + i
            aRow = aSheet.Item(iRows)
            For j = 0 To c2 - c1
                ' i Or j is an integer bitwise Or, non-zero for every position except the master
                ' at offset (0,0).
                If i Or j Then
                    C = c1 + j

                    Cell = aRow.Item(C)
                    ' ProcOneCell_ and ProcOneCell_SetV_ return at once for any cell carrying mr
                    ' or mc, so followers never take a value of their own.
                    appendProp(Cell, "s", -5)
                    removeProp(Cell, "v")
                    removeProp(Cell, "txt")
                    removeProp(Cell, "rowSpan")
                    removeProp(Cell, "colSpan")
                    ' mr is the row distance and mc the column distance to the master; a cell in
                    ' the master's own row or column gets only one of them.
                    If (i > 0) Then appendProp(Cell, "mr", i)       'conflict with r 
                    If (j > 0) Then appendProp(Cell, "mc", j)       'conflict with r

                    If Not mhResult Is Nothing Then
                        If i Or j Then
                            ' Followers are pushed with empty value and text, style -5 and zero
                            ' spans.
                            PushMerge(mhResult, sheetNo, iRows, C, "", "", (-5).ToString(), 0, 0, "")
                        End If
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Applies every table node t under moTsNode. For each field child it resolves the edit style,
    ''' stamps properties on the covered cells and merges them according to the table's expansion
    ''' style s (1 to 4) and, for style 4, the field's hm value. Other s or hm values change no
    ''' cells. sIdKey, ev and eh joined, is the expansion key passed to ProcCellInTab_setAtt_.
    ''' </summary>
    Private Sub ProcCellInTab_()

        Dim bIsMerge As Boolean
        Dim C1 As Integer
        Dim C2 As Integer
        Dim cR As Integer
        Dim iR As Integer
        Dim iC As Integer
        Dim FNode As XmlElement
        Dim sIdKey As String = ""

        Dim TNode As XmlElement

        Dim r1 As Integer
        Dim r2 As Integer
        Dim cellV As String
        Dim cellH As String
        Dim iSheet As Integer
        Dim expdStyle As Integer

        Dim oTable_f As XmlNodeList = moTsNode.GetElementsByTagName("t")
        For Each TNode In oTable_f

            ' sh is 1-based in the XML, while moArrV uses 0-based sheets.
            iSheet = CInt(TNode.GetAttribute("sh") - 1)
            expdStyle = CInt(TNode.GetAttribute("s"))

            cellV = TNode.GetAttribute("ev")
            cellH = TNode.GetAttribute("eh")
            sIdKey = cellV & cellH
            For Each FNode In TNode.ChildNodes
                r1 = CInt(FNode.GetAttribute("r1"))
                C1 = CInt(FNode.GetAttribute("c1"))
                r2 = CInt(FNode.GetAttribute("r2"))
                C2 = CInt(FNode.GetAttribute("c2"))
                cR = CInt(FNode.GetAttribute("hm"))
                ' Default when the field gives no style: cantEdit for a read-only book, otherwise
                ' textbox.
                Dim rwStyle As editStyle = IIf(thisBook.IsReadOnly, editStyle.cantEdit, editStyle.textbox)
                ' After this block every field node has an s attribute, which
                ' ProcCellInTab_setAtt_ reads. In a read-only book any style above -1 is forced to
                ' cantEdit and written back to the node.
                If FNode.Attributes.GetNamedItem("s") IsNot Nothing AndAlso FNode.GetAttribute("s") <> "" Then
                    rwStyle = CInt(FNode.GetAttribute("s"))
                    If thisBook.IsReadOnly And CInt(rwStyle) > -1 Then
                        rwStyle = editStyle.cantEdit
                        FNode.SetAttribute("s", CInt(rwStyle))
                    End If
                Else
                    FNode.SetAttribute("s", CInt(rwStyle))
                End If


                Select Case expdStyle
                    Case 1                               '横向展开                           
                        bIsMerge = (r2 > r1) Or (C2 > C1)
                        ' Style 1 treats the field as one block: a single stamp on the top-left
                        ' cell with key "00", so no e property, then one merge of the whole
                        ' rectangle. Stamping comes first because setMergeCell checks the master's
                        ' style and pushes its css.
                        ProcCellInTab_setAtt_(iSheet, r1, C1, FNode, "00")
                        If bIsMerge Then setMergeCell(iSheet, r1, C1, r2, C2)

                    Case 2                               '纵向展开
                        bIsMerge = C2 > C1
                        ' Style 2 stamps column C1 on each row and merges that row across C1..C2.
                        ' Rows 4..6 and columns 2..3 yield merged pairs (4,2)-(4,3), (5,2)-(5,3)
                        ' and (6,2)-(6,3).
                        For iR = r1 To r2
                            ProcCellInTab_setAtt_(iSheet, iR, C1, FNode, sIdKey)
                            If bIsMerge Then setMergeCell(iSheet, iR, C1, iR, C2)
                        Next
                    Case 3                               '纵横向展开
                        bIsMerge = r2 > r1
                        ' Style 3 is the transpose: each column from C1 to C2 is stamped at row r1
                        ' and merged down to r2.
                        For iC = C1 To C2
                            ProcCellInTab_setAtt_(iSheet, r1, iC, FNode, sIdKey)
                            If bIsMerge Then setMergeCell(iSheet, r1, iC, r2, iC)
                        Next

                    Case 4                              '双向展开
                        ' For style 4, hm picks the layout and key. 0 stamps every cell unmerged
                        ' with ev and eh; 1 works like style 2 with ev and "0"; 2 works like style
                        ' 3 with "0" and eh.
                        Select Case cR
                            Case 0                          '扩展时呆板不变
                                bIsMerge = False
                                sIdKey = cellV & cellH
                                For iR = r1 To r2
                                    For iC = C1 To C2
                                        ProcCellInTab_setAtt_(iSheet, iR, iC, FNode, sIdKey)
                                    Next
                                Next

                            Case 1                              '横向展开行跟随
                                bIsMerge = C2 > C1
                                sIdKey = cellV & "0"
                                For iR = r1 To r2
                                    ProcCellInTab_setAtt_(iSheet, iR, C1, FNode, sIdKey)
                                    If bIsMerge Then setMergeCell(iSheet, iR, C1, iR, C2)
                                Next

                            Case 2                              '纵向展开
                                bIsMerge = r2 > r1
                                sIdKey = "0" & cellH
                                For iC = C1 To C2
                                    ProcCellInTab_setAtt_(iSheet, r1, iC, FNode, sIdKey)
                                    If bIsMerge Then setMergeCell(iSheet, r1, iC, r2, iC)
                                Next
                            Case Else
                        End Select
                End Select

            Next
        Next
    End Sub

    '处理区域类型的名字。
    'Sheet("Sheet1").Range("A1:D3").Vlaue=100 ,这种情况。
    Private Sub ProcCellInTab_setAtt_(ByVal sh As Integer, ByVal r As Integer, ByVal C As Integer, ByRef FNode As XmlElement, Optional ByVal expandRC As String = "00")
        ' Stamps one cell with the field's properties: fid, bt for attachment types, link when the
        ' field id is in the comma-separated thisBook.LinkFlds, and css from xl. A style already
        ' on the cell at or below hiddenV wins over the field's s; otherwise the field's s is
        ' stored. When the resulting style is -1 or lower, the method returns before e, sn, mia
        ' and st.
        Dim oSSc As Hashtable
        Dim bCellCSS As String
        Dim lCellStyle As editStyle
        Dim FieldId As String

        oSSc = moArrV.Item(sh).item(r).item(C)

        FieldId = FNode.GetAttribute("i")

        ' bt becomes buildtype.Url when isUrl is 1 and buildtype.FilePath when isFp is 1;
        ' otherwise it is kept as given.
        If FNode.Attributes.GetNamedItem("bt") IsNot Nothing AndAlso FNode.GetAttribute("bt") <> "" Then
            '不在前端计算id，只有isUrl的时候，才称之为Url，由后台计算器计算好，前台图片，只需要src
            If FNode.GetAttribute("isUrl") = "1" Then
                appendProp(oSSc, "bt", buildtype.Url)
            ElseIf FNode.GetAttribute("isFp") = "1" Then
                appendProp(oSSc, "bt", buildtype.FilePath)
            Else                '还有img
                appendProp(oSSc, "bt", FNode.GetAttribute("bt"))
            End If
        Else
        End If

        If thisBook.LinkFlds <> "" AndAlso f_itemExists(FieldId, thisBook.LinkFlds, ",") Then       'this field is a linked value
            appendProp(oSSc, "link", FieldId)
        End If

        '这里有一个问题。 在非第一个横排下，L属性，即算法隐藏属性大于0，而且是数值，在出现在客户端的时候。
        'expands下，风格将为负值，将采用s值。

        bCellCSS = FNode.GetAttribute("xl")     'this css textEl not JS obj style
        If bCellCSS.Length > 0 Then appendProp(oSSc, "css", bCellCSS)

        If oSSc.ContainsKey("s") AndAlso oSSc("s") <= editStyle.hiddenV Then           '1级是计算隐藏，l属性,可能受到横向展开的影响。
            lCellStyle = oSSc.Item("s")

            '2级是数据权限权限，风格是S。
        Else
            lCellStyle = FNode.GetAttribute("s")
            appendProp(oSSc, "s", CInt(lCellStyle))
        End If
        appendProp(oSSc, "fid", FieldId)

        If lCellStyle <= -1 Then
            Return  'exit old way.
        End If

        ' Key "00" means no expansion key, so e is written only for the expanding table styles.
        If expandRC <> "00" Then
            appendProp(oSSc, "e", expandRC)
        End If

        '新增sn 属性  
        If Not FNode.Attributes.GetNamedItem("sn") Is Nothing Then
            If FNode.GetAttribute("sn") <> "" Then
                appendProp(oSSc, "sn", FNode.GetAttribute("sn"))
            End If
        End If
        ' mia is recorded only when it is "1" and only for dropdown, tree and list styles.
        If (lCellStyle = editStyle.dropdown) OrElse (lCellStyle = editStyle.tree) OrElse (lCellStyle = editStyle.list) Then  '下拉选择
            If Not FNode.Attributes.GetNamedItem("mia") Is Nothing Then
                If FNode.GetAttribute("mia") = "1" Then
                    appendProp(oSSc, "mia", FNode.GetAttribute("mia"))
                End If
            End If
        End If

        '树形下拉的自定义下拉列表id
        If (lCellStyle = editStyle.tree) OrElse (lCellStyle = editStyle.list) Then
            ' For tree and list, the sn written above is replaced by the tree attribute and the
            ' field id joined with a comma.
            appendProp(oSSc, "sn", FNode.GetAttribute("tree") + "," + FNode.GetAttribute("i"))
        End If

        '可编辑时的 自定义类型 Value属性  ,暂时用于 AutoComplete
        If Not FNode.Attributes.GetNamedItem("st") Is Nothing Then
            If FNode.GetAttribute("st") <> "" Then
                appendProp(oSSc, "st", FNode.GetAttribute("st"))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets one cell's value, refreshes its style and display text, and pushes the change to
    ''' mhResult; merged followers are skipped. Style handling runs only for cells whose s is above
    ''' -3. createdropdown with a non-empty sn makes a dropdown, and doLock turns an editable cell
    ''' into cantEdit. doUnlock with clearDD returns a dropdown to the field's own style, or textbox
    ''' if that is also dropdown. doUnlock alone restores the style saved in sOld.
    ''' </summary>
    Private Sub ProcOneCell_(ByRef oCell As Hashtable, ByVal v As String, ByVal f As xlField, ByVal CallOnOpenCase As Boolean, _
                             ByVal sh As Integer, ByVal r As Integer, ByVal C As Integer, _
                             Optional ByVal doLock As Boolean = False, Optional ByVal createdropdown As Boolean = False, _
                             Optional ByVal sn As String = "", Optional ByVal mia As Integer = 0, Optional ByVal doUnlock As Boolean = False, Optional ByVal clearDD As Boolean = False)
        Dim iBaseType As Integer
        Dim fldid As String

        Dim newstyle As editStyle
        Dim bUpdateCellStyle As Boolean
        If oCell.ContainsKey("mr") Then Return '合并单元格的非主单元格，不做任何处理。2011-04-19
        If oCell.ContainsKey("mc") Then Return
        Dim bIsToHiddenCell As Boolean
        Dim valChged As Boolean = False
        ' SetV_ takes v ByRef, so from here v is the normalized stored value, and valChged tells
        ' whether it differs from the previous one.
        ProcOneCell_SetV_(oCell, v, f, CallOnOpenCase, sh, r, C, valChged, createdropdown)      '2009-03，不在返回值和txt，只考虑，v属性的值。
        ' For an invisible book only the value is kept; styles, text and the push to mhResult are
        ' skipped.
        If Not thisBook.Visible Then Return
        newstyle = oCell.Item("s")
        ' Styles of -3 and below count as hidden and keep their style unchanged.
        If newstyle.ToString() = "" OrElse newstyle > -3 Then
            bIsToHiddenCell = False
        Else
            bIsToHiddenCell = True
        End If

        If bIsToHiddenCell Then         '可能是隐藏，不为真隐藏，但为L属性隐藏
        Else
            bUpdateCellStyle = False
            If createdropdown AndAlso sn.Length > 0 Then
                newstyle = editStyle.dropdown
                bUpdateCellStyle = True
                appendProp(oCell, "sn", sn)
                appendProp(oCell, "mia", mia)
            Else
                If doLock Then
                    If newstyle > -1 Then   '2009-08-01
                        newstyle = editStyle.cantEdit
                        bUpdateCellStyle = True
                    End If
                Else
                    If clearDD AndAlso doUnlock Then
                        If newstyle = editStyle.dropdown Then               '只有单元格的原始属性是下拉选择的，才能解锁 20110705
                            If f.EditStyle = editStyle.dropdown Then
                                newstyle = editStyle.textbox
                            Else
                                newstyle = f.EditStyle
                            End If
                            bUpdateCellStyle = True
                        End If
                    ElseIf doUnlock AndAlso oCell.ContainsKey("sOld") Then       '因为isLock有旧值的时候，才需要解锁    '解锁的时候，不能光看旧的sOld属性，还要保证isLocked是锁定的，否则，计算器属性变化后。解锁单元格，将会改变下拉选择到文本框
                        If newstyle <> oCell("sOld") Then
                            newstyle = CInt(oCell("sOld"))
                            bUpdateCellStyle = True
                        End If
                        oCell.Remove("sOld")   '执行者削除一个属性。

                    End If

                End If
            End If
            If bUpdateCellStyle Then
                ' sOld is saved only on the first style change outside an unlock. Repeated locks
                ' therefore keep the original style, and a later unlock returns to it and removes
                ' the key.
                If (doUnlock = False AndAlso oCell.ContainsKey("sOld") = False AndAlso oCell.ContainsKey("s")) Then
                    oCell.Add("sOld", CInt(oCell.Item("s")))
                End If
                appendProp(oCell, "s", CInt(newstyle))
            End If
        End If
        Dim newvalue As String
        Dim sValue As String = v
        ' Unchanged values keep their existing txt, falling back to v; changed values start from
        ' the new value.
        newvalue = IIf(valChged, sValue, getProp(oCell, "txt", v))
        fldid = f.fldId
        iBaseType = f.BaseType
        Dim isImgSrc As String = ""

        ' Text is recomputed only on open or when the value changed.
        If CallOnOpenCase = False AndAlso valChged = False Then
        Else
            ' Non-empty values of types other than hyperlink and picture go to
            ' moFormat.getValByStyle together with the field id and the current display text.
            If Not sValue Is Nothing AndAlso sValue.Length + 0 > 0 AndAlso iBaseType <> fieldType.HyperLink AndAlso iBaseType <> fieldType.PictureType Then          '非附件类型的
                moFormat.getValByStyle(fldid, sValue, newvalue)
            End If
            ' TypeName gives the runtime class name, so this zero check runs only for a BaseBook
            ' instance, not for derived classes. Example: with DisplayZeros set to False, v of "0"
            ' or "0.00" gives empty text.
            If TypeName(Me) = "BaseBook" Then        '本身书，才能用零值不可见的判断。
                If GetWorkBookOptions(moOptions, "view/window", "DisplayZeros") = "False" AndAlso IsNumeric(v) Then
                    newvalue = IIf(CDbl(v) = 0, "", newvalue)
                End If
            End If
            appendProp(oCell, "txt", newvalue)

            ' Hidden cells get txt but no picture or link handling and no push to mhResult.
            If bIsToHiddenCell Then
                Return
            End If

            ' Picture and hyperlink values go to their helpers only when non-empty; the resulting
            ' src is read back for the push.
            If iBaseType = fieldType.PictureType Then               '文件路径类型，或图片类型， 全部用图片来处理。
                If sValue <> "" Then
                    ProcOneCell_pic_(oCell, sValue, r, C)
                End If
                isImgSrc = getProp(oCell, "src", "")
            ElseIf iBaseType = fieldType.HyperLink Then               '文件路径类型，或图片类型， 全部用图片来处理。
                If sValue <> "" Then
                    ProcOneCell_link_(oCell, sValue, r, C)
                End If
                isImgSrc = getProp(oCell, "src", "")
            Else
            End If
        End If
        ' Cells on sheets flagged isHide are never pushed, and others only when the value or style
        ' changed. The style argument is empty when the style did not change.
        If Not mhResult Is Nothing AndAlso Not moSheetInfo(sh).item("isHide") Then
            '每一轮都不同
            If valChged OrElse bUpdateCellStyle Then
                PushCell(mhResult, sh, r, C, iBaseType, fldid, sValue, newvalue, createdropdown, IIf(bUpdateCellStyle, newstyle, ""), sn, mia, isImgSrc)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Normalizes the value, stores it in the cell's v and reports through valChged whether it
    ''' differs from what was stored. On open for a new or transferred book
    ''' (thisBookIsNewOrTransWi_), an empty incoming v keeps the stored value and still counts as
    ''' changed. A change queues dependent cells into mhFormulaCells through moCalculator with the
    ''' 1-based sheet number. This is skipped while creating a dropdown, and on open when
    ''' calAllFormulas_ returns False.
    ''' </summary>
    Private Sub ProcOneCell_SetV_(ByRef oCell As Hashtable, ByRef v As String, ByVal f As xlField, ByVal CallOnOpenCase As Boolean, _
                     ByVal sh As Integer, ByVal r As Integer, ByVal C As Integer, ByRef valChged As Boolean, Optional ByVal createdropdown As Boolean = False)

        Dim invalue As String
        Dim iBaseType As Integer
        If oCell.ContainsKey("mr") Then Return      '合并单元格的非主单元格，不做任何处理。2011-04-19
        If oCell.ContainsKey("mc") Then Return
        ' A Nothing value is treated as empty, so v is never Nothing on return.
        If v Is Nothing Then v = ""
        valChged = False

        If CallOnOpenCase AndAlso thisBookIsNewOrTransWi_() AndAlso v = "" AndAlso getProp(oCell, "v", "").ToString <> "" Then    '空白模板的值，不计算，直接取
            v = getProp(oCell, "v", "").ToString     '上传的话，用以前值
            valChged = True
        ElseIf v.ToString <> getProp(oCell, "v", "").ToString Then                 '2009-03-03
            valChged = True
        End If
        If createdropdown Then       '此函数下拉选择的对话框内，调用ReCalcAllFomulasOnOpen 会进来，但不需要计算
        ElseIf valChged Then
            If (CallOnOpenCase = False OrElse calAllFormulas_()) Then
                moCalculator.getNeedCalCellsByParam(sh + 1, r, C, mhFormulaCells)
            End If
        Else

        End If

        invalue = v
        iBaseType = f.BaseType

        If Not invalue Is Nothing AndAlso invalue.Length + 0 > 0 AndAlso iBaseType <> fieldType.HyperLink AndAlso iBaseType <> fieldType.PictureType Then          '非附件类型的
            ' For base type 3 the text 00:00:00 is removed, and a value that is still numeric is
            ' converted with numToDate.
            If iBaseType = 3 AndAlso invalue.IndexOf("00:00:00") <> -1 Then
                invalue = invalue.Replace("00:00:00", "")
            End If
            If iBaseType = 3 AndAlso IsNumeric(invalue) Then        '可能为数值。老系统
                invalue = numToDate(CDbl(invalue))
            ElseIf iBaseType = fieldType.MDoubleType AndAlso IsNumeric(invalue) Then
                invalue = Format(CDbl(invalue), "")
            End If
        End If
        ' Stored back even when unchanged, and returned through the ByRef v.
        oCell.Item("v") = invalue
        v = invalue
    End Sub

    ''' <summary>
    ''' Copies data validation settings onto every cell of each listed range. Each child of sNode
    ''' needs an rng child, held in dvNode, with the range and 1-based sheet, and a dv child, held
    ''' in fNode, with the settings. Children missing either are skipped. Cells get dvt and ime only
    ''' when t is above 0, and dvsi, dvit and dvim only when si is the text True.
    ''' </summary>
    Private Sub ProcCellDataValidation(ByVal sNode As XmlElement)
        If sNode Is Nothing Then
            Return
        End If
        Dim C1 As Integer
        Dim C2 As Integer
        Dim r1 As Integer
        Dim r2 As Integer
        Dim iSheet As Integer
        Dim Cell As Integer
        Dim R As Integer
        Dim oSSc As Hashtable
        Dim fNode As XmlElement
        Dim rNode As XmlElement
        Dim dvNode As XmlElement

        For Each rNode In sNode.ChildNodes
            dvNode = rNode.SelectSingleNode("rng")
            If dvNode Is Nothing Then
                Continue For
            End If
            fNode = rNode.SelectSingleNode("dv")
            If fNode Is Nothing Then
                Continue For
            End If
            r1 = dvNode.GetAttribute("r1")
            r2 = dvNode.GetAttribute("r2")
            C1 = dvNode.GetAttribute("c1")
            C2 = dvNode.GetAttribute("c2")
            iSheet = CInt(dvNode.GetAttribute("sh") - 1)
            For R = r1 To r2
                For Cell = C1 To C2

                    oSSc = moArrV.Item(iSheet).item(R).item(Cell)
                    If fNode.GetAttribute("t") > 0 Then
                        appendProp(oSSc, "dvt", fNode.GetAttribute("t"))
                        If (fNode.GetAttribute("si") = "True") Then
                            appendProp(oSSc, "dvsi", fNode.GetAttribute("si"))
                            appendProp(oSSc, "dvit", fNode.GetAttribute("it"))
                            appendProp(oSSc, "dvim", fNode.GetAttribute("im"))
                        End If
                        appendProp(oSSc, "ime", fNode.GetAttribute("ime"))
                    End If
                Next
            Next
        Next
    End Sub

    '插入了from table i, 手工插入了几行，自动向后扩表，可以连续插入几组值
    '插入几行，从第几行开始插入，当前表索引。
    ' insBatch : 3:2,6:2表示，从第三行插入2行，第6行插入2行以此类推
    Friend Sub Rule_insBatch(ByRef t As xlTable, ByVal insBatch As String)
        ' Inserts several groups of rows or columns into table t, with one expandForm call per
        ' pos:count pair copying existing content into the new rows. If the counts total zero
        ' nothing more happens. Otherwise MaxRn grows by the total, and each merged field is
        ' unmerged and merged again once per pair.
        Dim batchs() As String = Split(insBatch, ",")
        Dim maxBatchs As Integer = UBound(batchs)
        Dim tsNode As XmlElement = moTsNode.SelectSingleNode("t[@i='" & t.tabId & "']")
        Dim batchs_i() As String
        Dim Rows As Long
        Dim i As Integer
        Dim fromRow As Long
        Dim toRow As Long
        Dim fromLastRows As Long
        Dim lastR As Long
        Dim period As Long

        Dim fld As xlField
        Dim rng As xlRng

        fromLastRows = 0
        For i = 0 To maxBatchs
            batchs_i = Split(batchs(i), ":")
            fromRow = CLng(batchs_i(0))
            Rows = CLng(batchs_i(1))
            ' Re-selected on every pass because expandForm reloads the template document with
            ' LoadXml, which replaces its nodes.
            tsNode = moTsNode.SelectSingleNode("t[@i='" & t.tabId & "']")
            ' Positions in insBatch are relative to the table start before any insert, so rows
            ' added by earlier pairs in this loop shift later pairs. Example: a table starting at
            ' row 5 and the pairs "3:2,6:1" copy from row 7 and insert 2 rows, then copy from
            ' row 12 and insert 1 row.
            ' insertBlankRow is False, so the new rows are copies rather than blanks.
            toRow = IIf(t.Style = ESCore11.CESEnum_TabStyle.etsVertical, t.rng.r1, t.rng.c1) + fromRow - 1 + fromLastRows
            '怎么表的结尾 ，向后移的其实帮忙 
            Call expandForm(IIf(t.Style = ESCore11.CESEnum_TabStyle.etsVertical, "r", "c"), CInt(Rows), CInt(toRow), tsNode, False)
            ' Running total of inserted rows, used to shift later pairs.
            fromLastRows += Rows
        Next
        If fromLastRows = 0 Then
            Return
        End If
        t.MaxRn += fromLastRows
        lastR = CLng(Split(batchs(0), ":")(0))

        lastR = UBound(batchs)       '插入对的表行，要取最后一行的位置，而不是第一行。
        lastR = CLng(Split(batchs(lastR), ":")(0))

        ' fromRow is reused here as the pair index, and period is that pair's position.
        fromRow = 0
        period = 0
        Do While fromRow <= maxBatchs
            period = CLng(Split(batchs(fromRow), ":")(0))
            ' toRow is the larger of RecNum - period + 1 and the last pair's position - period + 1
            ' + total inserted. Example: for "3:2,6:2" with RecNum 10, the first pair gives max(8,
            ' 8) = 8 and the second max(5, 5) = 5.
            toRow = Math.Max(t.RecNum - period + 1, CLng(Split(batchs(maxBatchs), ":")(0)) - period + 1 + fromLastRows)
            ' Fields are indexed from 1 in t.item.
            For i = 1 To t.fieldNum
                fld = t.item(i)
                If fld.isMerge Then
                    rng = GetXlRngOnFld_(fld, t.Style, toRow, period, 0, 1)
                    xl_UnMerge(rng, t.Style)
                    xl_setMerge(rng, t.Style)
                End If
            Next
            fromRow += 1
        Loop
    End Sub
    ''' <summary>
    ''' Inserts insertRowNum rows (flag "r") or columns (any other flag) into the table in tNode.
    ''' The ESRuleAgent engine rewrites the whole template XML, the template is reloaded, and the
    ''' sheet's moArrV is grown. Unless opening, formulas around the insertion are then
    ''' recalculated. CopyFromRc 0 means the position just before the table's last one.
    ''' </summary>
    Public Sub expandForm(ByVal insertFlag As String, ByVal insertRowNum As Integer, ByVal CopyFromRc As Integer, ByVal tNode As XmlElement, Optional ByVal insertBlankRow As Boolean = True, Optional ByVal CallOnOpenCase As Boolean = False)

        Dim iSheet As Integer
        Dim CopyFromRcx As Integer
        Dim tableID As String

        iSheet = CInt(tNode.GetAttribute("sh") - 1)
        Dim at As ESCore11.ESRuleAgent = New ESCore11.ESRuleAgentClass
        tableID = tNode.GetAttribute("i")

        Dim ScrTbl As String = moTpRoot.OuterXml
        Dim targTbl As String = ""    '必须还是String类型，OUT类型无法从非字符串变为字符串

        Dim bCopyLastRow As Boolean = False
        Dim oFNode As XmlElement

        ' The last row or column comes from the table's own r2/c2 when its s is 1, otherwise from
        ' the first field with hm=0.
        If tNode.GetAttribute("s") = 1 Or tNode.GetAttribute("s") = 1 Then
            CopyFromRcx = CInt(tNode.GetAttribute(insertFlag & "2"))
        Else
            oFNode = tNode.SelectSingleNode("f[@hm=0]")
            CopyFromRcx = CInt(oFNode.GetAttribute(insertFlag & "2"))
            oFNode = Nothing
        End If
        If CopyFromRc = 0 Then
            CopyFromRc = CopyFromRcx - 1
        End If

        '前端扩表引擎，如果复制最后一行，表尾部分，需要做特殊处理。 
        If CopyFromRc = CopyFromRcx Then
            bCopyLastRow = True
        End If

        ' Each stage is bracketed by moDebug.Append, with False before it and True after.
        moDebug.Append("ExpandTableForWeb", False, True)
        Dim CopyFromRcA As Integer = CopyFromRc
        ' The engine and the recalculation get one past CopyFromRc unless it is already the last
        ' position, so both examples pass 12; moArrV is expanded at CopyFromRc itself.
        If CopyFromRcA < CopyFromRcx Then
            CopyFromRcA = CopyFromRcA + 1
        End If
        at.ExpandTableForWeb(ScrTbl, tableID, targTbl, msPrintProp, insertRowNum, insertFlag, CopyFromRcA, bCopyLastRow, "")
        moDebug.Append("ExpandTableForWeb", True, True)

        at = Nothing
        ' The engine's output comes back in ScrTbl. After LoadXml the old moTpRoot is no longer in
        ' the document, so it is reassigned to the new root before loadRoot.
        moTpRoot.OwnerDocument.LoadXml(ScrTbl)
        moTpRoot = moTpRoot.OwnerDocument.DocumentElement
        loadRoot(moTpRoot)

        '1.修改moArrV
        moDebug.Append("expandArrV0", False, True)
        If insertFlag = "r" Then
            expandArrV0_R(moArrV.Item(iSheet), CopyFromRc, insertRowNum, insertBlankRow)
        Else
            expandArrV0_C(moArrV.Item(iSheet), CopyFromRc, insertRowNum, insertBlankRow)
        End If
        moDebug.Append("expandArrV0", True, True)

        moDebug.Append("calFormulasOnExpened", False, True)
        If Not CallOnOpenCase Then
            ' Recalculation takes the 1-based sheet number.
            calFormulasOnExpened(True, insertFlag, IIf(CopyFromRc < CopyFromRcx, CopyFromRc + 1, CopyFromRc), insertRowNum, iSheet + 1)
        End If
        moDebug.Append("calFormulasOnExpened", True, True)
    End Sub
End Class
