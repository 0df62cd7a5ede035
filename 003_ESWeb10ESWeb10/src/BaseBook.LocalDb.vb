' Imports Excel sheet data, already held as nested ArrayList rows of Hashtable cells, into the
' local database for BaseBook. initTables_1Tab_ builds an xlTable and its xlField layout from an
' ESxlTable definition. xl_2_localDb then walks m_oTabs inside one transaction, sending one-row
' tables to xl_2_localDb_1 and the others to xl_2_localDb_nx, and rolls back at the first failure.
' Cells are found by sheet index (SheetId - 1), row and column, and each cell's "v" key holds its
' value. xl_getV normalizes a value and reports whether it counts as empty. getFinalRng,
' xl_2_localDb_n and xl_2_localDb_x turn ranges into 1-based value arrays whose first row carries
' thisBook.kk.
Option Strict Off
Option Explicit On
Imports ESCommon
Imports ESCore11

Partial Public Class BaseBook
#Region "excell 导入"
    ''' <summary>
    ''' Copies the layout of ESTab into xlTab and adds one xlField per field. For a cross table only
    ''' the fields whose HeadMark equals headMark are taken, so one cross table is imported as
    ''' several xlTables, one per headMark. fldsHasAuth and fldIdsHasAutoIdBeforeSave only affect
    ''' each field's notNull flag, through fldIsNotNull_.
    ''' </summary>
    Private Sub initTables_1Tab_(ByRef xlTab As xlTable, ByRef ESTab As ESCore11.ESxlTable,
       ByVal fldsHasAuth As String, Optional ByVal headMark As Integer = -1,
        Optional ByVal fldIdsHasAutoIdBeforeSave As String = "")
        Dim isCross As Boolean
        Dim i As Integer
        Dim r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer
        Dim l As Integer
        Dim sFlds As String = ""
        Dim xlFld As xlField
        ' Cross handling depends on the source style; xlTab.Style may be rewritten below, so this
        ' flag is fixed first.
        isCross = (ESTab.style = CESEnum_TabStyle.ES_CrossTab)
        Dim oFlds As String = ""
        '
        ' 标识需要导入的字段**********************************************************
        ' 新版本的升级表单版中, 导入表单版时,  不需要addauth 这样的处理. 将导入后，再删除无权限而导入的数据即可.
        ' 不会存在，在整体导入时.将不具有权限的字段提示给用户的情况.
        ' 所以, 新版本不需要addauth 的相关代码.
        ' 这里面保留addauth 的代码, 为了兼容旧的excel 操作模板. 原理就是，冗余导入，导入后再删除.
        '-----------------------------------------------------------------------------
        With ESTab
            xlTab.tabId = .Id
            xlTab.TabName = .Name
            xlTab.SheetId = .SheetId
            If isCross Then
                ' Each headMark slice of a cross table gets its own name, e.g. Id 7 with headMark
                ' 1 gives "T7_1".
                xlTab.LocalName = "T" & .Id & "_" & headMark
            End If
            If (Not isCross) Or headMark = 0 Then
                xlTab.Style = .style
            Else
                ' A cross slice with headMark 0 keeps the cross style; headMark 1 becomes a row
                ' list (BC_2Rows); any other value becomes a column list (BC_2Cols).
                xlTab.Style = IIf(headMark = 1, CESEnum_TabStyle.BC_2Rows, CESEnum_TabStyle.BC_2Cols)
            End If
            xlTab.IsCross = (.style = CESEnum_TabStyle.ES_CrossTab)
            xlTab.ExtRightward = .ExtRightward
            xlTab.ExtDownward = .ExtDownward

            ' r1/c1 start at 0 meaning "not set yet"; the loop grows the table's bounding box to
            ' the min of all field starts and the max of all field ends.
            r1 = 0 : c1 = 0 : r2 = 0 : c2 = 0
            l = .Fields.Count

            For i = 1 To l
                With .Fields.Item(i)
                    If isCross Then
                        ' GoTo J1000 skips the field entirely: it is not added and not listed in
                        ' fldsList.
                        If Not (.HeadMark = headMark) Then GoTo J1000
                    End If
                    xlFld = New xlField
                    xlFld.Parent = xlTab
                    xlFld.fldId = .Id
                    xlFld.FldName = .Name
                    xlFld.LocalName = "F" & .Id
                    xlFld.BaseType = .BaseType
                    xlFld.headMark = .HeadMark
                    xlFld.hasFormula = .hasFormula
                    xlFld.notNull = fldIsNotNull_(ESTab.Fields.Item(i), fldsHasAuth, fldIdsHasAutoIdBeforeSave)
                    xlFld.notNullPrompt = .Prompt
                    xlFld.linkType = .linkType
                    xlFld.linkRtId = .linkRtId
                    xlFld.linkRtName = .linkRtName
                    xlFld.linkUrl = .linkUrl
                    xlFld.linkPara = .linkPara
                    xlFld.linkEditMode = .linkEditMode
                    xlFld.TreeSeparateFill = .treeSeparateFill
                    xlFld.StdId = .stdId
                    xlFld.StdType = .stdType
                    xlFld.StdFilter = .stdFilter
                    xlFld.StdFilterSpec = .stdFilterSpec
                    xlFld.StdMia = .StdMia
                    xlFld.ListFill = .ListFill
                    xlFld.NoClear = .NoClear
                    xlFld.isMerge = .isMerge
                    xlFld.multiSelList = .multiSelList
                    xlFld.m_oFldStdList = .FldStdList
                    xlFld.opCondSpec = .OpCondSpec
                    xlFld.isUrl = .IsUrl
                    xlFld.InputFingerPrint = .InputFingerPrint
                    xlFld.RtnTypeOnFpMatched = .RtnTypeOnFpMatched
                    xlFld.RtnOnFpMatched = .RtnOnFpMatched
                    xlFld.RtnOnFpMatchFail = .RtnOnFpMatchFail
                    xlFld.ScopeOfFpMatch = .ScopeOfFpMatch
                    xlFld.RtfIdForFpMatch = .RtfIdForFpMatch
                    xlFld.FldMeanForFpMatch = .FldMeanForFpMatch
                    xlFld.stdName = .stdName
                    xlFld.stdObject = Nothing
                    xlFld.l = .l
                    xlFld.sheetId = .SheetId
                    ' rng0 keeps the template position while rng is the working range; both start
                    ' equal.
                    xlFld.rng0.setRng(.Rf, .Cf, .Rt, .Ct, .SheetId)
                    xlFld.rng.setRng(.Rf, .Cf, .Rt, .Ct, .SheetId)
                    If r1 = 0 Or .Rf < r1 Then r1 = .Rf
                    If c1 = 0 Or .Cf < c1 Then c1 = .Cf
                    If .Rt > r2 Then r2 = .Rt
                    If .Ct > c2 Then c2 = .Ct
                End With
                xlTab.addFld(xlFld)
                ' fldsList collects the LocalNames ("F" & Id), comma separated; xl_2_localDb_n
                ' later splits this list to find the fields by name.
                f_appItemToList(xlFld.LocalName, sFlds, ",")
J1000:
            Next i
            xlTab.fldsList = sFlds
            xlTab.rng0.setRng(r1, c1, r2, c2, xlTab.SheetId)
            xlTab.rng.setRng(r1, c1, r2, c2, xlTab.SheetId)
            ' The record count comes from the bounding box, e.g. a BC_2Rows table whose fields
            ' span rows 5 to 9 gives RecNum0 = 5; other styles leave RecNum0 unchanged.
            If xlTab.Style = CESEnum_TabStyle.BC_1Row Then
                xlTab.RecNum0 = 1
            Else
                If xlTab.Style = CESEnum_TabStyle.BC_2Rows Then
                    xlTab.RecNum0 = r2 - r1 + 1
                Else
                    If xlTab.Style = CESEnum_TabStyle.BC_2Cols Then
                        xlTab.RecNum0 = c2 - c1 + 1
                    End If
                End If
            End If
            xlTab.RecNum = xlTab.RecNum0
        End With
    End Sub

    ''' <summary>
    ''' Returns True only when the field is NotNull, is not an identity field, is not listed in
    ''' fldIdsHasAutoIdBeforeSave, and the user has rights on it ("*" in fldsHasAuth grants all
    ''' fields).
    ''' </summary>
    Private Function fldIsNotNull_(ByRef f As ESCore11.ESxlField,
                                   ByVal fldsHasAuth As String, ByVal fldIdsHasAutoIdBeforeSave As String) As Boolean
        ' 检查notnull.
        Dim t_r As Boolean
        ' 冗余导入的excel 模板.. 先不管有权限/ 无权限。 但确保必填字段的权限。
        t_r = f.NotNull And (Not f.IsIdentity)
        If t_r Then
            ' 有权限的，但是自增字段。导入.作为冗余字段，再导入后删除时，会被排除掉
            If f_itemExists(f.Id, fldIdsHasAutoIdBeforeSave, ",") Then
                t_r = False
            End If
        End If
        If t_r Then
            ' 必填字段，有权限。
            If Not (fldsHasAuth = "*") Then
                If Not f_itemExists(f.Id, fldsHasAuth, ",") Then
                    ' 没有字段权限。
                    t_r = False
                End If
            End If
        End If
        fldIsNotNull_ = t_r
    End Function


    '  恢复旧的导入功能的代码. 2013-08-09 **********************************************
    ' 需要和xlTable 类/ xl.m_oTabs  行/ 列表导入统筹一起. 2013-08-09
    '--------------------------------------------------------------------------------------

    Public Function xl_2_localDb() As Boolean
        ' Any runtime error jumps to early, which records the error in m_err, rolls back an open
        ' transaction and returns False.
        On Error GoTo early
        Dim i As Integer
        Dim l As Integer
        Dim xlTab As xlTable
        l = m_oTabs.Count
        ' With no tables the function returns its default False and never opens a transaction.
        If l = 0 Then Exit Function
        ' 数据一个表一个表的导入，以免一次导入, out of memory
        '------------------------------------------------------------------
        m_oDba.BeginTrans()
        For i = 1 To l
            xlTab = m_oTabs.item(i)
            If xlTab.Style = CESEnum_TabStyle.BC_1Row Then
                If Not xl_2_localDb_1(xlTab) Then
                    m_oDba.RollbackTrans()
                    Exit Function
                End If
            Else
                If Not xl_2_localDb_nx(xlTab, "", False, Nothing, False) Then
                    m_oDba.RollbackTrans()
                    Exit Function
                End If
            End If
        Next i
        m_oDba.CommitTrans()

        ' 清空m_oTabs 对象 表列表.
        '------------------------------------------------------------------
        case_clearObject()
        xl_2_localDb = True
finish:
        Exit Function
early:
        xl_2_localDb = False
        assignErr(m_err, Err.Number, Err.Description, "xl_2_localDb")
        If m_oDba.InTrans Then m_oDba.RollbackTrans()
        Resume finish
    End Function
    ''' <summary>
    ''' Writes one record of a one-row table: each field's value is read from the top-left cell of
    ''' its range and written to column "F" &amp; fldId of table "T" &amp; tabId, on the row whose
    ''' kk equals thisBook.kk. Index 0 of arrCol is left unused because fields are 1-based. Failures
    ''' raise an error rather than returning False.
    ''' </summary>
    Friend Function xl_2_localDb_1(t As xlTable) As Boolean
        ' 将excel 导入到本地数据库.
        '  保存表t 到内存库。
        Dim l As Integer
        Dim j As Integer
        Dim xlFld As xlField
        Dim objV As Object
        Dim arrCol() As CESType_dbCol
        Dim arrNeed() As CESType_dbCol
        ' 获得字段列表.

        l = t.fieldNum
        ' 构造.
        ReDim arrCol(l)
        Dim ix As Integer
        ix = t.SheetId - 1
        For j = 1 To l
            xlFld = t(j)
            objV = ArrV(ix)(xlFld.Rng.r1)(xlFld.Rng.c1)("v")
            ' bIsNull is not passed, so only the error, tab and marker values are cleared here; no
            ' empty check is done.
            xl_getV(objV, xlFld.BaseType)
            DBPub.SetDbCol(arrCol(j), objV, "F" & xlFld.fldId, dbType_(xlFld.BaseType), False, "=", False, False)
        Next j
        Dim sTable As String
        sTable = "T" & t.tabId

        ' 先更新主键.
        ReDim arrNeed(1)
        DBPub.SetDbCol(arrNeed(1), thisBook.kk, "kk", ESCommon.CESEnum_DataType.ES_Long, False, "=", False, False)
        m_oDba.UpdateTable(sTable, arrCol, arrNeed, "", "", 1)
        xl_2_localDb_1 = True
    End Function
    ''' <summary>
    ''' Returns a clone of the field's range, narrowed to rngLimit when hasMatchRng is set. For
    ''' example, a BC_2Rows field spanning rows 3 to 20 with a limit of rows 5 to 8 gives rows 5 to
    ''' 8, columns unchanged. Cross tables are clipped on both axes; any other style is returned
    ''' unclipped.
    ''' </summary>
    Private Function getFinalRng(ByRef f As xlField, ByVal hasMatchRng As Boolean, ByRef rngLimit As xlRng) As xlRng
        ' 获取待导入的最终的导入的值的  范围.
        Dim ts As ESCore11.CESEnum_TabStyle
        Dim rng As xlRng
        rng = f.rng.clone

        ts = f.Parent.style
        If Not hasMatchRng Then
            getFinalRng = rng
        Else
            If ts = CESEnum_TabStyle.BC_2Rows Then
                rng.r1 = System.Math.Max(rng.r1, rngLimit.r1)
                rng.r2 = System.Math.Min(rng.r2, rngLimit.r2)
            Else
                If ts = CESEnum_TabStyle.BC_2Cols Then
                    rng.c1 = System.Math.Max(rng.c1, rngLimit.c1)
                    rng.c2 = System.Math.Min(rng.c2, rngLimit.c2)
                Else
                    If ts = CESEnum_TabStyle.ES_CrossTab Then
                        rng.r1 = System.Math.Max(rng.r1, rngLimit.r1)
                        rng.r2 = System.Math.Min(rng.r2, rngLimit.r2)
                        rng.c1 = System.Math.Max(rng.c1, rngLimit.c1)
                        rng.c2 = System.Math.Min(rng.c2, rngLimit.c2)
                    End If
                End If
            End If
            getFinalRng = rng
        End If
    End Function
    ''' <summary>
    ''' Fills arrVals(1..2+nLen, 1..l) for a row or column list: row 1 is the kk of each kept
    ''' record, row 2 its record number, and rows 3 onward the field values in the order of fldIds
    ''' (or t.fldsList when fldIds is empty). recNum returns how many records were kept. The record
    ''' count l and start come from the first field's final range, so all fields are assumed to
    ''' share that extent.
    ''' </summary>
    Private Sub xl_2_localDb_n(ByVal t As xlTable, ByVal fldIds As String,
        ByRef arrVals As Object, ByRef recNum As Integer,
        Optional ByVal hasMatchRng As Boolean = False, Optional ByRef rngLimit As xlRng = Nothing, Optional ByVal ruleExecCon As Boolean = False)
        ' 将excel 导入到本地数据库.
        ' 不是一行表中.
        '  保存表t 到内存库, arrVals 是待写入的记录集. 可能是多行.
        Dim xlFld As xlField
        Dim bt As CESEnum_BaseType
        Dim objV As Object
        Dim l As Integer  ' 记录数
        Dim notSave As Boolean 'objV是否为空？

        Dim nLen As Integer '字段个数
        Dim c1 As Integer
        Dim arrBts() As String
        Dim arrR1() As String
        Dim arrC1() As String
        Dim sBt As String
        Dim sR1 As String
        Dim sC1 As String
        Dim rs As Integer

        Dim arrRr As ArrayList
        Dim x As Integer
        Dim x0 As Integer

        Dim r As Integer
        Dim i As Integer
        Dim iSheet As Integer
        Dim iRec As Integer
        Dim arrTab As ArrayList
        Dim rng As xlRng

        ' Only the first field's range is clipped; the other fields use their own start row or
        ' column with the record index from this range.
        rng = getFinalRng(t(1), hasMatchRng, rngLimit)
        nLen = t.fieldNum
        Dim arrFldIds() As String
        If Len(fldIds) > 0 Then
            ' 这种情况 不肯能 在upload 的时候执行（不写sql），所以不考虑cross的情况
            arrFldIds = Split(fldIds, ",")
        Else
            arrFldIds = Split(t.fldsList, ",")
        End If
        nLen = UBound(arrFldIds) + 1
        ' 
        ' 找到所有字段
        '------------------------
        sBt = ""
        sR1 = ""
        sC1 = ""
        ' Base type, first row and first column per field are packed into comma lists and split
        ' again, so the record loop reads them by position.
        For i = 0 To nLen - 1
            xlFld = t(arrFldIds(i))
            If i > 0 Then
                sBt = sBt & ","
                sR1 = sR1 & ","
                sC1 = sC1 & ","
            End If
            sBt = sBt & xlFld.BaseType '::直接执行方法，不做查找，直接存储。
            sR1 = sR1 & xlFld.rng.r1
            sC1 = sC1 & xlFld.rng.c1
        Next i
        arrBts = sBt.Split(",")
        arrR1 = sR1.Split(",")
        arrC1 = sC1.Split(",")

        xlFld = t(1)
        ' 有定位行列的情况. 需要考虑t.insert.row+cols 的情况. 只适应first 的情况.
        If hasMatchRng Then
            ' rs is the offset of the matched range from the template start, e.g. template first
            ' row 10 and match at row 13 gives rs = 3, so records are numbered 4, 5 and so on. Any
            ' style other than BC_2Rows is treated as a column list.
            rs = IIf(t.Style = CESEnum_TabStyle.BC_2Rows, rng.r1 - xlFld.rng.r1, rng.c1 - xlFld.rng.c1)
            ' 这样根据匹配的内容创建 rs. 可行的. 
            ' 在每行/列记录导入的时候. 假设旧行已经被删除.
        Else
            rs = 0
        End If
        l = IIf(t.Style = CESEnum_TabStyle.BC_2Rows, rng.r2 - rng.r1 + 1, rng.c2 - rng.c1 + 1)
        '
        ' 转换excel 内容到数据库
        '-----------------------------
        ReDim arrVals(2 + nLen, l)
        iRec = 1
        iSheet = t.SheetId - 1
        arrTab = CType(moArrV(iSheet), ArrayList)
        ' r walks rows for BC_2Rows and columns otherwise; it starts one before the first so the
        ' loop's increment lands on it.
        r = IIf(t.Style = CESEnum_TabStyle.BC_2Rows, rng.r1, rng.c1) - 1

        For i = 1 To l
            notSave = True
            r = r + 1
            ' For row lists x0 is the record's row and x the field's column; for column lists x is
            ' the record's column and x0 the field's row.
            If t.Style = CESEnum_TabStyle.BC_2Rows Then
                arrRr = CType(arrTab(r), ArrayList)
                x0 = r
            Else
                x = r
            End If
            ' 确定基本信息.
            '-------------------------------------
            For c1 = 1 To nLen
                bt = arrBts(c1 - 1)
                If t.Style = CESEnum_TabStyle.BC_2Rows Then
                    x = arrC1(c1 - 1)
                Else
                    x0 = arrR1(c1 - 1)
                    arrRr = CType(arrTab(x0), ArrayList)
                End If
                objV = getValFmArrv(arrRr, arrTab, x0, x)
                ' notSave starts True for each record and is cleared by xl_getV as soon as any
                ' field holds a non-empty value.
                xl_getV(objV, bt, notSave)
                arrVals(2 + c1, iRec) = objV
            Next c1
            ' Record number and values are written at iRec even for an empty record; since iRec is
            ' not advanced, the next record overwrites them.
            arrVals(2, iRec) = rs + i
            ' An empty record is kept only when rules are being run, it is the last one and
            ' nothing was kept before, so the caller still gets one row to match against.
            If (Not notSave) OrElse (i = l AndAlso iRec = 1 AndAlso ruleExecCon) Then
                ' 主键.
                '-----------------------------------------
                ' ::保存记录的时候，去掉空的行.
                ' ::执行规则时，为了识别是不是同一行，这一行需要保留, 由调用函数删除
                arrVals(1, iRec) = thisBook.kk
                iRec = iRec + 1
            End If
        Next

        recNum = iRec - 1  ' recNum 最后一行号.

    End Sub
    ''' <summary>
    ''' Reads the value of cell (r, c). A merged cell points to its master with "mr" (rows back)
    ''' and/or "mc" (columns back), and the value is then read from the master, e.g. a cell at row 7
    ''' with mr = 2 reads row 5.
    ''' </summary>
    Private Function getValFmArrv(ByVal arrTr As ArrayList, ByRef arrTab As ArrayList, ByVal r As Integer, ByVal c As Integer) As Object
        Dim h As Hashtable
        Dim b As Boolean
        ' 
        ' 第五项 v : value 值
        ' 第六项 mr - master row row
        ' 第七项 mc - master row col

        h = CType(arrTr(c), Hashtable)
        b = False
        If h.ContainsKey("mr") Then
            b = True
            ' The master row is looked up in the whole sheet arrTab, because the passed row only
            ' holds the current row.
            arrTr = CType(arrTab(r - h.Item("mr")), ArrayList)
        End If
        If h.ContainsKey("mc") Then
            b = True
            c = c - h.Item("mc")
        End If
        If b Then
            h = CType(arrTr(c), Hashtable)
        End If

        getValFmArrv = h.Item("v")
    End Function

    ''' <summary>
    ''' Fills arrVals for one field over a grid of cells: row 1 is kk, rows 2 and 3 are the 1-based
    ''' row and column inside the range, and row 4 is the cell value. With a match range, rngLimit
    ''' replaces the field's range completely. For example, rows 2 to 4 and columns 3 to 6 give 3 x
    ''' 4 = 12 slots; recNum returns how many were kept.
    ''' </summary>
    Private Sub xl_2_localDb_x(ByRef arrVals As Object, ByRef f As xlField, ByRef recNum As Integer,
        Optional ByVal hasMatchRng As Boolean = False, Optional ByRef rngLimit As xlRng = Nothing, Optional ByVal ruleExecCon As Boolean = False)

        ' 非一行表的情况. 还没有考虑是否是列表的情况.!!!!!!!!!!!!!!!!!!!!!
        Dim rng As xlRng
        Dim sheetidx As Integer
        Dim arrSheet As ArrayList
        Dim row As ArrayList
        Dim notSave As Boolean
        Dim r1 As Integer, c1 As Integer, c2 As Integer, r As Integer
        Dim r2 As Integer, c As Integer
        Dim v As Object
        Dim bt As CESEnum_BaseType

        ' 获得基本的bt , r1 ,c1 , rs.....
        '------------------------------------------------
        rng = f.rng.clone
        If hasMatchRng Then
            rng = rngLimit.clone
        End If
        ' c1 = 1 only sizes the array to four value rows (3 + c1).
        c1 = 1
        bt = f.BaseType
        r1 = rng.r2 - rng.r1 + 1
        c2 = rng.c2 - rng.c1 + 1
        r2 = r1 * c2 ' 所有记录数量.
        '
        ' 转换excel 内容到数据库
        '-----------------------------
        ReDim arrVals(3 + c1, r2)
        recNum = 1
        sheetidx = f.sheetId - 1
        arrSheet = CType(ArrV(sheetidx), ArrayList)
        For r = 1 To r1
            row = CType(arrSheet(rng.r1 + r - 1), ArrayList)
            For c = 1 To c2
                notSave = True
                v = CType(row(rng.c1 + c - 1), Hashtable).Item("v")
                ' 这里的情况 不考虑 mr mc
                arrVals(2, recNum) = r
                arrVals(3, recNum) = c
                ' The value is stored before xl_getV runs, so xl_getV here only decides whether
                ' the cell is kept.
                arrVals(4, recNum) = v
                ' zeroIsNull is False, so a numeric 0 counts as a value and its cell is kept.
                xl_getV(v, bt, notSave, False)
                ' Like xl_2_localDb_n, an empty grid still keeps its last cell when rules are
                ' being run.
                If (Not notSave) OrElse (r = r1 AndAlso c = c2 AndAlso recNum = 1 AndAlso ruleExecCon) Then
                    arrVals(1, recNum) = thisBook.kk
                    recNum = recNum + 1
                End If
            Next c
        Next r
        recNum = recNum - 1  ' recNum 最后一行号.
    End Sub
    ''' <summary>
    ''' v is cleared to "" when it is an error, a tab, or the marker character. bIsNull works as
    ''' in/out: callers pass True for "still empty", and it is only changed when True on entry, so
    ''' passing False skips all empty checks.
    ''' </summary>
    Private Sub xl_getV(ByRef v As Object, ByVal bt As ESCommon.CESEnum_BaseType, Optional ByRef bIsNull As Boolean = False, Optional ByVal zeroIsNull As Boolean = True)
        ' 导入/
        '  此实现用于一开始的导入操作. 
        ' 手工（旧的）导入可能为空的情况
        ' 导入.
        ' 转换v 的值为数据库的值.
        ' 这里不做分析. 不做格式转换. 直接转换.
        ' 20040413
        ' v 是从excel 中获取的值.
        '-------------------.
        Dim t_b As Boolean
        If IsError(v) Then v = ""
        If v = Chr(9) Then v = ""
        If v = ChrW(-24159) Then v = ""  ' 没有值, 表达式得到的结果.
        If bIsNull And (Not IsNothing(v)) Then
            ' Numeric: a non-zero number counts as a value; zero counts only when zeroIsNull is
            ' False; non-numeric text leaves it empty.
            If bt = CESEnum_BaseType.BT_Numeric Then
                ' 这里的转换, 多个组织之间不一致.
                If IsNumeric(v) Then
                    If v <> 0 Then
                        bIsNull = False
                    ElseIf Not zeroIsNull Then
                        bIsNull = False
                    End If
                End If
            ElseIf bt = CESEnum_BaseType.BT_DateTime Then
                ' 这里的转换, 多个组织之间不一致.
                If Trim(v) = "" Or v = "0" Then
                    t_b = False
                Else
                    If IsDate(v) Then
                        If CDate(v).ToOADate <= 0 Then
                            t_b = False
                        Else
                            t_b = True
                        End If
                    Else
                        If IsNumeric(v) Then
                            If IsDate(Date.FromOADate(CDbl(v))) Then
                                t_b = True
                                v = Date.FromOADate(CDbl(v))
                            Else
                                t_b = False
                            End If
                        Else
                            t_b = False
                        End If
                    End If
                End If
                If t_b Then
                    bIsNull = False
                Else
                    v = Nothing
                    bIsNull = True
                End If
            Else
                ' Every other base type counts as a value when its text is not empty.
                If Len(v) > 0 Then
                    bIsNull = False
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Expands merged cells along the first column (BC_2Rows, key "rowSpan") or the first row
    ''' (BC_2Cols, key "colSpan"), calling xl_UnMerge_Cell for each merge and skipping over its
    ''' span. Any other style does nothing.
    ''' </summary>
    Private Sub xl_UnMerge(ByRef xlRng As xlRng, ByVal flag As CESEnum_TabStyle)
        ' 行单元格合并 - 行合并.
        Dim i As Long
        Dim iEnd As Long
        Dim r1 As Long, r2 As Long, c1 As Long, c2 As Long
        Dim s As Integer
        Dim arrRow As ArrayList
        Dim h1 As Hashtable
        s = xlRng.sheetIdx - 1
        arrRow = CType(moArrV(s), ArrayList)
        xlRng.getRngInfo(r1, c1, r2, c2, -1)
        If flag = CESEnum_TabStyle.BC_2Rows Then
            i = r1
            iEnd = r1
            Do While i <= r2
                h1 = CType(arrRow(i)(c1), Hashtable)
                If h1.ContainsKey("rowSpan") Then
                    iEnd = i + h1("rowSpan") - 1
                    xl_UnMerge_Cell(h1, flag, s, i, c1, arrRow)
                    ' The scan jumps past the whole merge, so cells inside a span are not checked
                    ' again.
                    i = iEnd + 1
                Else
                    i = i + 1
                End If
            Loop
            ' A merge running past the range end widens the range, e.g. r1 = 3, r2 = 6 and a cell
            ' at row 5 with rowSpan 4 gives iEnd = 8, so r2 becomes 8.
            If iEnd > r2 Then xlRng.r2 = CInt(iEnd)
        Else
            If flag = CESEnum_TabStyle.BC_2Cols Then
                i = c1
                iEnd = c1
                Do While i <= c2
                    h1 = CType(arrRow(r1)(i), Hashtable)
                    If h1.ContainsKey("colSpan") Then
                        iEnd = i + h1("colSpan") - 1
                        xl_UnMerge_Cell(h1, flag, s, r1, i, arrRow)
                        i = iEnd + 1
                    Else
                        i = i + 1
                    End If
                Loop
                ' Same widening for columns: c2 grows to the end of a merge that runs past it.
                If iEnd > c2 Then xlRng.c2 = CInt(iEnd)
            End If
        End If

    End Sub
#End Region
End Class
