' Fills the per-sheet cell grid moArrV, where each sheet holds a list of row ArrayLists whose
' items are per-cell Hashtables, from recordsets and from sheet XML. showData_match turns each
' record's offsets into grid cells through the field's range and passes every value to
' ProcOneCell_. showData_dd_ reads pending dropdown bindings, applies them cell by cell through
' dd_bindToFld_, then clears their waiting flag. showData_Reorder reloads a table in a given order
' and clears rows beyond the new count. The XML readers mark hidden rows and columns, record row
' heights and column widths in per-sheet side lists, and copy cell values, styles and merges from
' moCsRoot into the grid.
Option Strict Off
Option Explicit On
Imports ESCal10
Imports zenvoRia
Imports ESCore11
Imports System.Xml
Imports ESCommon
Imports MidaTo.ESWeb10.inc
Partial Public Class BaseBook


    ''' <summary>
    ''' Writes one table's recordset into the grid. Column 0 of each record holds the row offset,
    ''' and for Cross tables column 1 holds the column offset. startRn and endRn are never assigned
    ''' here, so their values come only from the showData_getRs call.
    ''' </summary>
    Friend Sub showData_match(ByVal t As xlTable, Optional ByVal CallOnOpenCase As Boolean = False _
                     , Optional ByVal flds As String = "", Optional ByVal withmark As Boolean = False, Optional ByVal formulaFlds As String = "", Optional ByVal lockFlds As String = "", Optional ByVal isCleared As Boolean = False)
        'CallOnOpenCase=true：表示从OnOpen事件中调用Match
        '               false:表示从newTable中Match显示
        '新方式：基于t.rng展开显示

        Dim arr As Object
        Dim startRn As Integer
        Dim endRn As Integer
        '----------------------------------getRs
        Dim oRsArr As ESCommon.IRecordset

        ' An empty recordset returns before GetRows, so the later read of rowArray(0, 0) never
        ' meets an empty array.
        oRsArr = showData_getRs(t, flds, withmark, True, startRn, endRn, "")
        '----------------------------------
        If oRsArr.EOF Then Exit Sub

        Dim r As Integer
        Dim c As Integer
        Dim rowArray As Object
        Dim m As Integer
        Dim n As Integer
        Dim colCount As Integer
        Dim fldIdx As Integer
        Dim cellRow As Integer
        Dim cellCol As Integer
        Dim oRs As zenvoRia.cRecordset

        Dim style As ESCore11.CESEnum_TabStyle
        Dim RowStart As Integer
        Dim RowEnd As Integer
        Dim colStart As Integer
        Dim RnNum As Integer
        Dim CnNum As Integer

        ' m is the first value column. Cross tables keep two offset columns and other styles keep
        ' one, and the field loop starts after them.
        m = IIf(t.Style = CESEnum_TabStyle.Cross, 2, 1)
        n = oRsArr.FieldCount

        oRs = CType(oRsArr, ESCommon.RS_Local).Instance()
        ' GetRows indexes by field first and record second, which is why offsets are read as
        ' rowArray(0, record) and values as rowArray(fldIdx, record).
        rowArray = oRs.GetRows
        style = t.Style
        RnNum = oRsArr.RowCount

        ' RowStart is the first record's offset, raised from 0 to 1. RowEnd is a count, not an
        ' end: offsets 3 through 7 give 7 - 3 + 1 = 5 rows.
        RowStart = rowArray(0, 0)
        If RowStart = 0 Then
            RowStart = 1
        End If
        RowEnd = rowArray(0, RnNum - 1) - rowArray(0, 0) + 1

        ' Only Cross tables span several columns, taken from startRn..endRn. Other styles use one
        ' column and leave colStart at 0, which GetXlRngOnFld_ reads only in its Cross branch.
        If style = CESEnum_TabStyle.Cross Then
            colStart = startRn
            CnNum = endRn - startRn + 1
        Else
            CnNum = 1
        End If

        ' r is the zero-based sheet index, and arr is that sheet's row list in moArrV.
        r = t.SheetId - 1
        arr = moArrV.Item(r)
        ' colCount is the upper bound of the record dimension, so the inner loop visits every
        ' fetched record.
        colCount = UBound(rowArray, 2)

        For fldIdx = m To n - 1
            Dim fldName As String
            fldName = oRsArr.FieldName(fldIdx)
            Dim f As xlField
            ' A recordset column with no matching field on the table is skipped through findNext.
            f = t.item(fldName)
            If f Is Nothing Then
                GoTo findNext
            End If


            Dim itemBaseType As CESEnum_BaseType
            itemBaseType = f.BaseType

            Dim isFormula As Boolean
            isFormula = f_itemExists(fldName, formulaFlds, ",")

            Dim isLock As Boolean
            ' The lock list is searched only when it is non-empty; otherwise the cells stay
            ' unlocked.
            If Len(lockFlds) > 0 Then
                isLock = f_itemExists(fldName, lockFlds, ",")
            Else
                isLock = False
            End If

            Dim rng As xlRng
            ' rng covers the field's cells for this batch of records. It is used only to unmerge
            ' the field before the writes and merge it again afterwards, and only when the book is
            ' visible.
            rng = GetXlRngOnFld_(f, style, RowEnd, RowStart, CnNum, colStart)

            If f.isMerge AndAlso thisBook.Visible Then
                xl_UnMerge(rng, style) '非Match的区域，先将合并去掉
            End If

            For c = 0 To colCount '第c列
                Dim cv As Object
                cv = rowArray(fldIdx, c)

                ' A Hoz offset moves down the rows from f.rng.r1, a Vert offset moves across the
                ' columns from f.rng.c1, and Cross uses both. For example, offset 3 with r1 = 10
                ' lands on row 12.
                If style = CESEnum_TabStyle.Hoz Then
                    cellRow = rowArray(0, c) + f.rng.r1 - 1
                    cellCol = f.rng.c1
                ElseIf style = ESCore11.CESEnum_TabStyle.Vert Then
                    cellRow = f.rng.r1
                    cellCol = rowArray(0, c) + f.rng.c1 - 1
                Else
                    cellRow = rowArray(0, c) + f.rng.r1 - 1
                    cellCol = rowArray(1, c) + f.rng.c1 - 1
                End If
                Dim rowList As ArrayList
                ' Each cell's Hashtable is taken from the sheet's row list and handed to
                ' ProcOneCell_ together with the value and the lock flag.
                rowList = arr(cellRow)
                Dim colHash As Hashtable
                colHash = rowList.Item(cellCol)

                ProcOneCell_(colHash, cv, f, CallOnOpenCase, r, cellRow, cellCol, isLock, False, "", 0, False, False)
            Next
            If f.isMerge AndAlso thisBook.Visible Then
                xl_setMerge(rng, style)
            End If

findNext:
        Next 'fld
        oRsArr = Nothing
    End Sub
    ''' <summary>
    ''' Re-sorts a table. The sheet data is first written into the local database, and a failure
    ''' re-raises m_err. The table is then shown again ordered by orderBy.
    ''' </summary>
    Friend Sub showData_Reorder(ByVal tLocalName As String, ByVal orderBy As String)
        '排序
        Dim t As xlTable
        t = m_oTabs.item(tLocalName)

        Dim [oR] As xlRng
        If Not xl_2_localDb_nx(t, "", False, [oR], False) Then
            Err.Raise(m_err.Number, , m_err.Description)
        End If


        Dim i As Long
        ' A table with MaxRn of 0 has nothing to show or clear.
        If t.MaxRn = 0 Then Exit Sub
        ' i is read afterwards as the number of rows that showData_n_ wrote.
        showData_n_(t, False, "", "", 1, "", i, orderBy, False)

        '已经保证，oTb中的数据行数<=MaxRn，所以不会再出现新行
        If t.MaxRn > i Then
            '清除多余的行
            Dim rng As xlRng
            ' The first field's range is cloned so that shifting it leaves the field untouched.
            ' For Hoz, r1 = 5, i = 3 and MaxRn = 10 give rows 8..18 to clear; Vert does the same
            ' with columns.
            rng = t.item(1).rng.clone
            If t.Style = CESEnum_TabStyle.Hoz Then
                rng.r1 = rng.r1 + i
                rng.r2 = rng.r1 + t.MaxRn
            ElseIf t.Style = CESEnum_TabStyle.Vert Then
                rng.c1 = rng.c1 + i
                rng.c2 = rng.c1 + t.MaxRn
            End If

            Dim d As Scripting.Dictionary
            d = New Scripting.DictionaryClass
            ' The leftover range goes to Rule_clearFlds with a fresh dictionary.
            Rule_clearFlds(d, t, t.fldsList, , True, rng, 1, CESEnum_TabStyle.Hoz, False, "")
        End If
    End Sub

    ''' <summary>
    ''' Applies dropdown bindings for this book's kk whose case_dd row is still waiting = 1.
    ''' Afterwards the flag is reset to 0, so a later call does not bind them again.
    ''' </summary>
    Friend Sub showData_dd_(Optional ByVal CallOnOpenCase As Boolean = True)
        Dim rs As ESCommon.IRecordset
        Dim sql As String
        Dim dbc(1) As CESType_dbCol
        DBPub.SetDbCol(dbc(1), thisBook.kk, "kk", CESEnum_DataType.String, False, "=", False, False)


        sql = "select ddf.*,dd.canEdit "
        sql = sql & " from case_dd_rf ddf, case_dd dd "
        sql = sql & " where ddf.kk=? and ddf.kk=dd.kk and ddf.cboName=dd.cboName and dd.waiting=1 "
        rs = m_oDba.ExecQuery(sql, dbc, "", 0, 0, False)
        If rs.EOF Then
            Exit Sub
        End If

        While Not rs.EOF
            ' A non-zero canEdit makes the bound dropdown editable.
            dd_bindToFld_(rs.Fields("rttId"), rs.Fields("rtfId"), _
              rs.Fields("rn", 0), rs.Fields("cn", 0), rs.Fields("cboName"), rs.Fields("canEdit") <> 0, CallOnOpenCase)
            rs.moveNext()
        End While

        '下拉绑定的情况

        sql = "update case_dd set waiting=0 where kk=? and waiting=1"
        m_oDba.ExecSql(sql, dbc, Nothing, False, 1)
    End Sub
    ''' <summary>
    ''' Finds the target field in one of two ways. A standard table is found by "T" &amp; rttId and
    ''' its field by "F" &amp; rtfId. Otherwise the field is looked up by rtfId across all tables
    ''' and its parent table is used. If the field is missing, the method returns without doing
    ''' anything.
    ''' </summary>
    Private Sub dd_bindToFld_(ByVal rttId As Long, ByVal rtfId As Long, ByVal rn As Long, _
                       ByVal cn As Long, ByVal nameOnSheet As String, ByVal canEdit As Boolean _
                       , Optional ByVal CallOnOpenCase As Boolean = True)
        '与showData_n结构相同

        Dim ts As xlTable
        Dim f As xlField
        Dim r As Integer
        Dim c As Integer

        ts = m_oTabs.item("T" & rttId)
        If ts Is Nothing Then
            '非标准表
            f = m_oTabs.GetFld(rtfId)
            If f Is Nothing Then
                Exit Sub
            End If
            ts = f.Parent
        Else
            f = ts.item("F" & rtfId)
            If f Is Nothing Then
                Exit Sub
            End If
        End If

        Dim c1 As Long
        Dim c2 As Long
        Dim r1 As Long
        Dim r2 As Long
        ' The field's full range is narrowed by table style. Fixed keeps only the top-left cell.
        ' Hoz keeps one column, and rn > 0 selects a single row counted from 1, so rn = 3 with r1
        ' = 10 gives row 12. Vert mirrors Hoz with rn across the columns. Other styles apply rn to
        ' rows and cn to columns. A zero rn or cn keeps the whole span in that direction.
        With f.rng
            .getRngInfo(r1, c1, r2, c2, -1)
            If ts.Style = CESEnum_TabStyle.Fixed Then
                r2 = r1
                c2 = c1
            ElseIf ts.Style = CESEnum_TabStyle.Hoz Then
                c2 = c1
                If rn > 0 Then
                    r1 = r1 + rn - 1
                    r2 = r1
                End If
            ElseIf ts.Style = CESEnum_TabStyle.Vert Then
                r2 = r1
                If rn > 0 Then
                    c1 = c1 + rn - 1
                    c2 = c1
                End If
            Else
                If rn > 0 Then
                    r1 = r1 + rn - 1
                    r2 = r1
                End If
                If cn > 0 Then
                    c1 = c1 + cn - 1
                    c2 = c1
                End If
            End If
        End With

        Dim arr As ArrayList
        Dim sheet As Integer
        sheet = f.sheetId - 1
        arr = moArrV.Item(sheet)

        Dim locked As Integer
        locked = IIf(canEdit, 0, 1)

        For r = r1 To r2 '第r行
            Dim rowArray As ArrayList
            rowArray = arr.Item(r)

            For c = c1 To c2
                Dim colHash As Hashtable
                colHash = CType(rowArray.Item(c), Hashtable)

                ' Each cell's current "v" is passed back as its value, along with the dropdown
                ' name and canEdit as 1 or 0.
                ProcOneCell_(colHash, colHash.Item("v"), f, CallOnOpenCase, sheet, r, c, False, True, nameOnSheet _
                 , IIf(canEdit, 1, 0), False, False)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Deletes the rows in the table's local copy that belong to this book's kk and have mark = 1.
    ''' The table name is joined into the SQL text, and only kk is passed as a parameter.
    ''' </summary>
    Friend Sub Rule_delMarkedInLocalDB(ByRef t As xlTable)
        '删除本地库中，标记为删除的行
        Dim sql As String
        Dim dbc(1) As CESType_dbCol
        DBPub.SetDbCol(dbc(1), thisBook.kk, "kk", CESEnum_DataType.String, False, "=", False, False)
        sql = "delete from " & t.LocalName & " where kk=? and mark=1 "
        m_oDba.ExecSql(sql, dbc, Nothing, False, 1)
    End Sub


    ''' <summary>
    ''' Builds the sheet range for a span of records. Hoz starts at f.rng.r1 + startRn - 1 and
    ''' covers RnNum rows across the field's columns, so r1 = 10, startRn = 3 and RnNum = 5 give
    ''' rows 12..16. Vert applies the same offset to columns, and Cross offsets both.
    ''' </summary>
    Private Function GetXlRngOnFld_(ByRef f As xlField, ByVal style As ESCore11.CESEnum_TabStyle, _
                                  Optional ByVal RnNum As Integer = 0, Optional ByVal startRn As Integer = 1, _
                                  Optional ByVal CnNum As Integer = 0, Optional ByVal startCn As Integer = 1) As xlRng

        '包含行列名

        Dim rng As New xlRng
        Dim startc As Integer
        Dim endc As Integer
        Dim endr As Integer
        Dim startr As Integer
        If style = CESEnum_TabStyle.Hoz Then
            startr = f.rng.r1 + startRn - 1
            endr = startr + RnNum - 1
            startc = f.rng.c1
            endc = f.rng.c2
        ElseIf style = CESEnum_TabStyle.Vert Then
            startc = f.rng.c1 + startRn - 1
            endc = startc + RnNum - 1
            startr = f.rng.r1
            endr = f.rng.r2
        Else
            startr = f.rng.r1 + startRn - 1
            endr = startr + RnNum - 1
            startc = f.rng.c1 + startCn - 1
            endc = startc + CnNum - 1
        End If
        rng.setRng(startr, startc, endr, endc, f.sheetId)
        GetXlRngOnFld_ = rng


    End Function


    ''' <summary>
    ''' Applies the XML row and column settings to the grid of the sheet whose 1-based index is in
    ''' attribute i. Hidden rows set "s" to -4 on column 0 of each row. Hidden columns set "s" on
    ''' those columns in every row counted by the sheet's "rows" entry, and set width 0pt on row 0.
    ''' Visible columns write their width in points on row 0 only.
    ''' </summary>
    Private Sub setRowsHeight(ByVal sNode As XmlElement)
        Dim EntryValue As Hashtable
        Dim std_node As XmlElement
        Dim WorkSheet As Integer
        Dim j As Integer
        Dim startC As Integer
        Dim endC As Integer
        Dim startR As Integer
        Dim endR As Integer
        Dim i_Node As XmlElement

        std_node = sNode.GetElementsByTagName("standard").Item(0)

        Dim sheetIndex As Integer
        sheetIndex = CDbl(sNode.GetAttribute("i")) - 1 '当前Sheet索引
        '隐藏的行标记
        Dim aAttNode As XmlElement
        aAttNode = sNode.SelectSingleNode("att/rows/rowheight[@height='0']")
        If Not aAttNode Is Nothing Then
            For Each i_Node In aAttNode.ChildNodes '将高度赋给数组中的hashtable
                startR = i_Node.GetAttribute("r1") '隐藏开始行号
                endR = i_Node.GetAttribute("r2") '隐藏结束行号
                For j = startR To endR
                    EntryValue = moArrV(sheetIndex)(j)(0)
                    PubWeb.appendProp(EntryValue, "s", -4) '隐藏
                Next
            Next
        End If

        '隐藏的列标记
        aAttNode = sNode.SelectSingleNode("att/cols/colwidth[@width='0']")
        If Not aAttNode Is Nothing Then
            For Each i_Node In aAttNode.ChildNodes '将宽度赋给数组中的hashtable
                startC = i_Node.GetAttribute("c1") '属性开始列
                endC = i_Node.GetAttribute("c2") '属性结束列

                For WorkSheet = 0 To moSheetInfo.Item(sheetIndex).item("rows") - 1
                    For j = startC To endC
                        EntryValue = moArrV(sheetIndex)(WorkSheet)(j)
                        If WorkSheet = 0 Then
                            PubWeb.appendProp(EntryValue, "width", "0pt")
                        End If
                        PubWeb.appendProp(EntryValue, "s", -4)
                    Next
                Next
            Next
        End If

        '0是为了自动转换成double型
        Dim cwWidthNode As XmlNodeList
        cwWidthNode = sNode.SelectNodes("att/cols/colwidth[@width>0]")
        For Each aAttNode In cwWidthNode
            For Each i_Node In aAttNode.ChildNodes  '将宽度赋给数组中的hashtable
                startC = i_Node.GetAttribute("c1") '属性开始列
                endC = i_Node.GetAttribute("c2") '属性结束列
                For j = startC To endC
                    EntryValue = moArrV(sheetIndex)(0)(j)
                    ' Row 0 is where column-wide properties such as width are kept.
                    PubWeb.appendProp(EntryValue, "width", (aAttNode.GetAttribute("width") + 0) & "pt")
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Appends one entry per call to m_oRowsStd, m_oRowsHidden and m_oRowsNotstd, so each list's
    ''' index follows the order in which sheets are passed in. The standard row height is stored in
    ''' pixels.
    ''' </summary>
    Private Sub GetRowsHeightInfo(ByVal sNode As XmlElement)
        Dim std_node As XmlElement
        Dim i As Integer '遍历行
        Dim RowsNotstd As Hashtable
        Dim RowsHidden As Hashtable
        Dim i_Node As XmlElement

        RowsNotstd = New Hashtable
        RowsHidden = New Hashtable
        m_oRowsNotstd.Add(RowsNotstd)
        m_oRowsHidden.Add(RowsHidden)

        std_node = sNode.GetElementsByTagName("standard").Item(0)
        m_oRowsStd.Add(PubWeb.Pt2Px(CSng(std_node.GetAttribute("height")))) '标准行高

        Dim rowsHeightNode As XmlElement
        Dim startR As Integer
        Dim endR As Integer
        '隐藏的行标记
        rowsHeightNode = sNode.SelectSingleNode("att/rows/rowheight[@height='0']")
        If Not rowsHeightNode Is Nothing Then
            For Each i_Node In rowsHeightNode.ChildNodes '将高度赋给数组中的hashtable
                startR = CInt(i_Node.GetAttribute("r1"))
                endR = CInt(i_Node.GetAttribute("r2"))
                For i = startR To endR
                    ' Hashtable.Add throws on a duplicate key, so a row listed in two hidden
                    ' ranges raises an error here.
                    RowsHidden.Add(i, 0)
                Next
            Next
        End If
        '行高不是标准行高的行
        Dim nodeList As XmlNodeList
        nodeList = sNode.SelectNodes("att/rows/rowheight[@height>0]") '0是为了自动转成Double型
        For Each rowsHeightNode In nodeList
            For Each i_Node In rowsHeightNode.ChildNodes '将高度赋给数组中的hashtable
                startR = i_Node.GetAttribute("r1")
                endR = i_Node.GetAttribute("r2")
                For i = startR To endR
                    ' Each row in a range gets that range's height converted from points to
                    ' pixels. A row that appears in two ranges throws, as with the hidden rows.
                    RowsNotstd.Add(i, PubWeb.Pt2Px(CSng(CDbl(rowsHeightNode.GetAttribute("height")))))
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Collects the hidden column numbers of one sheet into a new Hashtable appended to
    ''' m_oColsHidden, in the same per-call order as the row lists.
    ''' </summary>
    Private Sub GetColsWidthInfo(ByVal sNode As XmlElement)
        Dim i As Integer
        Dim startC As Integer
        Dim endC As Integer
        Dim ColsHidden As Hashtable
        Dim i_Node As XmlElement

        ColsHidden = New Hashtable
        m_oColsHidden.Add(ColsHidden)

        Dim colwidthNode As XmlElement
        colwidthNode = sNode.SelectSingleNode("att/cols/colwidth[@width='0']")
        If Not colwidthNode Is Nothing Then
            For Each i_Node In colwidthNode.ChildNodes '将宽度赋给数组中的hashtable
                startC = CInt(i_Node.GetAttribute("c1"))
                endC = CInt(i_Node.GetAttribute("c2"))
                For i = startC To endC
                    ColsHidden.Add(i, 0)
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Copies the cell data under moCsRoot into the grid; if moCsRoot is absent, nothing is done.
    ''' Each child node is a sheet with a 1-based i attribute, and each grandchild node is a cell
    ''' that may carry a val element, an xl style and an r2/c2 extent.
    ''' </summary>
    Private Sub ProcCellInCs_()
        Dim EntryValue As Hashtable
        If moCsRoot Is Nothing Then Exit Sub
        Dim nodeVal As XmlElement
        Dim nodeIndex As XmlElement
        Dim nodeIndex1 As XmlElement
        Dim sheetIndex As Integer
        Dim r As Integer
        Dim c As Integer
        Dim r2 As Integer
        Dim c2 As Integer
        Dim v As String
        Dim txt As String
        Dim css As String

        For Each nodeIndex In moCsRoot.ChildNodes '更新每一张工作表
            sheetIndex = CDbl(nodeIndex.GetAttribute("i")) - 1
            For Each nodeIndex1 In nodeIndex.ChildNodes '更新每一个单元格
                v = ""
                r = CInt(nodeIndex1.GetAttribute("r1"))
                c = CInt(nodeIndex1.GetAttribute("c1"))
                EntryValue = moArrV(sheetIndex)(r)(c)
                nodeVal = nodeIndex1.SelectSingleNode("val")
                If Not (nodeVal Is Nothing) Then
                    v = nodeVal.GetAttribute("v")
                    PubWeb.appendProp(EntryValue, "v", v)
                    txt = nodeVal.InnerText
                    ' The displayed text falls back to the raw value when val has no inner text.
                    If txt = "" Then txt = v

                    ' Zeros are hidden only when the object's runtime type is exactly BaseBook and
                    ' the DisplayZeros option is "False". In that case a numeric value of 0, such
                    ' as "0.00", shows as empty text.
                    If TypeName(Me) = "BaseBook" Then
                        If PubWeb.GetWorkBookOptions(moOptions, "view/window", "DisplayZeros") = "False" Then
                            If IsNumeric(v) Then
                                txt = IIf(CDbl(v) = 0, "", txt)
                            End If
                        End If
                    End If


                    PubWeb.appendProp(EntryValue, "txt", txt)

                End If

                css = nodeIndex1.GetAttribute("xl")
                If css.Length > 0 Then
                    PubWeb.appendProp(EntryValue, "css", css)
                End If



                '****** for Cal mathfunc ExcelMerge *****
                If Not nodeIndex1.Attributes.GetNamedItem("r2") Is Nothing Then
                    r2 = nodeIndex1.GetAttribute("r2")
                Else
                    r2 = r
                End If
                If Not nodeIndex1.Attributes.GetNamedItem("c2") Is Nothing Then
                    c2 = nodeIndex1.GetAttribute("c2")
                Else
                    c2 = c
                End If
                ' A missing r2 or c2 defaults to the start cell, so only a node spanning more than
                ' one cell, such as r1 = 2 with r2 = 4, is merged.
                If r2 > r OrElse c2 > c Then
                    setMergeCell(sheetIndex, r, c, r2, c2)
                End If

            Next
        Next
    End Sub


End Class
