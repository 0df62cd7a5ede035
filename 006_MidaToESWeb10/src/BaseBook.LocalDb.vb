' Moves worksheet cell values held in the in-memory arrays arrV/moArrV into local database tables,
' and checks not-null fields against those tables. Each cell is a hashtable with "v" plus merge
' markers: "mr"/"mc" offsets and "rowSpan"/"colSpan". getValFmArrv follows those markers back to a
' merge's top-left cell, and the unmerge and setMerge routines rewrite them. xl_getV blanks error,
' tab-only and placeholder values and can decide whether a value is empty, which decides which
' records the collectors keep. Fixed-column tables treat each row as a record and fixed-row tables
' each column; ValidNotNull_1_ sees only rows already saved under the current kk.
Imports ESCommon

Partial Public Class BaseBook

#Region "local db"
  ''' <summary>
  ''' general xl to localDb
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Friend Function xl_2_localDb_1(ByVal t As xlTable) As Boolean
    Dim f As xlField
    Dim fIdx As Long
    Dim i As Integer, v As Object
    ' fld, val for @LocalName
    Dim fNum As Integer = t.fieldNum()
    ' dbCols is sized fNum so indexes 1..fNum hold the fields and slot 0 stays unused; dbCol1(1)
    ' likewise holds the single key column.
    Dim dbCols(fNum) As CESType_dbCol
    Dim dbCol1(1) As CESType_dbCol
    Dim sIdx As Integer
    sIdx = t.SheetId - 1
    For i = 1 To fNum
      f = t.item(CType(i, Object))
      ' Only the field's top-left cell (r1, c1) is read, since a single-record table holds one
      ' value per field; SheetId is 1-based, hence sIdx = SheetId - 1.
      v = CType(arrV(sIdx)(f.rng.r1)(f.rng.c1), Hashtable)("v")
      ' Called without bIsNull, so only the error/tab/placeholder blanking applies; no empty test
      ' or date conversion happens here.
      xl_getV(v, f.BaseType)
      DBPub.SetDbCol(dbCols(i), v, "F" & f.fldId, dbType_(f.BaseType))
      f = Nothing
    Next
    'save 
    Dim LocalName As String = "T" & t.tabId
    DBPub.SetDbCol(dbCol1(1), thisBook.kk, "kk", CESEnum_DataType.vbString)
    m_oDba.UpdateTable(LocalName, dbCols, dbCol1)
    Return True
  End Function
  ''' <summary>
  ''' 获取最终限定取值的行列范围
  ''' </summary>
  ''' <param name="f"></param>
  ''' <param name="hasMatchRng"></param>
  ''' <param name="rngLimit"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function getFinalRng(ByRef f As xlField, ByVal hasMatchRng As Boolean, ByRef rngLimit As xlRng) As xlRng
    Dim rngRet As xlRng
    Dim nTabStyle As ESCore11.CESEnum_TabStyle
    ' Works on a clone so clamping never changes the field's own range.
    rngRet = f.rng.clone
    nTabStyle = CType(f.Parent.style, ESCore11.CESEnum_TabStyle)
    If Not hasMatchRng Then Return rngRet
    ' Clamps only along the axis records grow in: ColFix narrows rows, RowFix columns, NoFix both;
    ' e.g. field rows 5..20 with limit rows 8..30 gives rows 8..20. Other styles get the unclamped
    ' clone.
    If nTabStyle = ESCore11.CESEnum_TabStyle.Tab_ColFix Then
      rngRet.r1 = Math.Max(rngRet.r1, rngLimit.r1)
      rngRet.r2 = Math.Min(rngRet.r2, rngLimit.r2)
    ElseIf nTabStyle = ESCore11.CESEnum_TabStyle.Tab_RowFix Then
      rngRet.c1 = Math.Max(rngRet.c1, rngLimit.c1)
      rngRet.c2 = Math.Min(rngRet.c2, rngLimit.c2)
    ElseIf nTabStyle = ESCore11.CESEnum_TabStyle.Tab_NoFix Then
      rngRet.r1 = Math.Max(rngRet.r1, rngLimit.r1)
      rngRet.r2 = Math.Min(rngRet.r2, rngLimit.r2)
      rngRet.c1 = Math.Max(rngRet.c1, rngLimit.c1)
      rngRet.c2 = Math.Min(rngRet.c2, rngLimit.c2)
    End If
    Return rngRet
  End Function
  ''' <summary>
  ''' general xl to localDb
  ''' </summary>
  ''' <param name="t"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Sub xl_2_localDb_n(ByVal t As xlTable, _
                             ByVal fldIds As String, _
                             ByRef arrVals As Object, ByRef recNum As Integer, _
                             Optional hasMatchRng As Boolean = False, _
                             Optional ByRef rngLimit As xlRng = Nothing, _
                             Optional ruleExecCon As Boolean = False _
                              )
    Dim recIdx As Integer, colIdx As Integer, iner As Integer
    Dim arrVr As ArrayList
    Dim bIsNull As Boolean, b As Boolean
    Dim rc1 As Integer, cc As Integer
    Dim arr1() As String, arr2() As String, arr3() As String
    Dim f1 As xlField
    Dim rngRet As xlRng

    f1 = t.item(CType(1, Object))
    ' The first field's range fixes the record positions; every listed field is read over those
    ' same positions.
    rngRet = getFinalRng(f1, hasMatchRng, rngLimit)
    Dim fldNum As Integer, arrFld() As String
    ' An empty fldIds means all fields in t.fldsList; the order of arrFld decides which value
    ' column (3, 4, ...) each field fills in arrVals.
    If Len(fldIds) > 0 Then
      arrFld = Split(fldIds, ",")
    Else
      arrFld = Split(t.fldsList, ",")
    End If
    fldNum = UBound(arrFld) + 1
    Dim types As String, cols As String, rows As String
    types = "" : cols = "" : rows = ""
    Dim fld As xlField
    For colIdx = 0 To fldNum - 1
      fld = t.item(arrFld(colIdx))
      ' Despite their names, cols collects each field's start row and rows its start column; in
      ' this single-line If all three separator appends run only when colIdx > 0.
      If colIdx > 0 Then types += ",": cols += ",": rows += ","
      types &= fld.BaseType
      cols &= fld.rng.r1
      rows &= fld.rng.c1
    Next
    arr1 = types.Split(",")
    arr2 = cols.Split(",")
    arr3 = rows.Split(",")
    f1 = t.item(CType(1, Object))
    Dim rowIdxAdd As Integer
    If hasMatchRng Then
      ' rowIdxAdd is how far the clamped start lies past the field's own start, so sequence
      ' numbers stay relative to the field: a field starting at row 5 clamped to row 8 numbers its
      ' first record 3 + 1 = 4.
      rowIdxAdd = CInt(IIf(t.Style = ESCore11.CESEnum_TabStyle.Tab_ColFix, rngRet.r1 - f1.rng.r1, rngRet.c1 - f1.rng.c1))
    Else
      rowIdxAdd = 0
    End If
    Dim rn As Integer, xt As ESCore11.CESEnum_TabStyle
    rn = CInt(IIf(t.Style = ESCore11.CESEnum_TabStyle.Tab_ColFix, rngRet.r2 - rngRet.r1 + 1, rngRet.c2 - rngRet.c1 + 1))
    ' arrVals(1,k) holds kk, (2,k) the sequence number and (2+n,k) the n-th field's value; index 0
    ' of both dimensions stays unused.
    ReDim arrVals(1 + fldNum + 1, rn)
    recIdx = 1
    Dim sh As Integer, r As Integer, c As Integer
    sh = t.SheetId - 1
    Dim arrTab As ArrayList, arrRow As ArrayList
    arrTab = arrV(sh)
    Dim bt As CESEnum_BaseType, oV As Object
    Dim rowIdx As Integer
    Dim xlCol As xlField
    ' rowIdx starts one before the first record position because it is advanced at the top of each
    ' pass.
    rowIdx = CInt(IIf(t.Style = ESCore11.CESEnum_TabStyle.Tab_ColFix, rngRet.r1, rngRet.c1)) - 1
    For c = 1 To rn
      ' b starts True for each record; xl_getV only clears it, and once cleared the empty test and
      ' date conversion are skipped for the remaining fields.
      b = True
      rowIdx += 1
      ' ColFix: a record is a row, so its row list is fetched once and each field supplies its
      ' column; otherwise a record is a column and each field supplies its row, whose list is
      ' fetched per field.
      If t.Style = ESCore11.CESEnum_TabStyle.Tab_ColFix Then
        arrRow = arrTab(rowIdx)
        cc = rowIdx
      Else
        rc1 = rowIdx
      End If
      For colIdx = 1 To fldNum
        bt = CType(arr1(colIdx - 1), CESEnum_BaseType)
        If t.Style = ESCore11.CESEnum_TabStyle.Tab_ColFix Then
          rc1 = arr3(colIdx - 1)
        Else
          cc = arr2(colIdx - 1)
          arrRow = arrTab(cc)
        End If
        oV = getValFmArrv(arrRow, arrTab, cc, rc1)
        xl_getV(oV, bt, b)
        arrVals(2 + colIdx, recIdx) = oV
      Next
      arrVals(2, recIdx) = rowIdxAdd + c
      ' A record is kept only if some field was non-empty (a double of 0 counts as empty);
      ' otherwise recIdx stays and the next record overwrites the slot. With ruleExecCon set, the
      ' last position is kept when nothing else was, so at least one record carrying kk comes
      ' back.
      If Not b OrElse _
        (c = rn AndAlso recIdx = 1 AndAlso ruleExecCon <> 0) Then
        arrVals(1, recIdx) = thisBook.kk
        recIdx += 1
      End If
    Next
    ' recNum is the number of kept records, i.e. valid columns 1..recNum of arrVals.
    recNum = recIdx - 1
  End Sub
  ''' <summary>
  ''' get v from arrV, arrTr is the column of cc, r&c is set value to
  ''' </summary>
  ''' <param name="arrTr"></param>
  ''' <param name="arrTab"></param>
  ''' <param name="r"></param>
  ''' <param name="c"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function getValFmArrv(ByVal arrTr As ArrayList, ByRef arrTab As ArrayList, ByVal r As Integer, ByVal c As Integer) As Object
    Dim resu As Object
    Dim ho As Hashtable
    Dim b As Boolean
    ' mr/mc are offsets from a merged cell back to its top-left; e.g. a cell at row 10, column 4
    ' with mr=2 and mc=1 is read from row 8, column 3. Either offset alone redirects only its own
    ' axis.
    ho = arrTr(c)
    b = False
    If ho.ContainsKey("mr") Then
      b = True
      arrTr = arrTab(r - ho("mr"))
    End If
    If ho.ContainsKey("mc") Then
      b = True
      c = c - ho("mc")
    End If
    If b Then
      ho = arrTr(c)
    End If
    ' Only the "v" entry is returned; display text and styling are not read.
    resu = ho("v")
    Return resu
  End Function
  ''' <summary>
  ''' for general xl to localDb
  ''' </summary> 
  Private Sub xl_2_localDb_x(ByRef arrVals As Object, _
                               ByRef f As xlField, ByRef recNum As Integer, _
                               Optional ByVal hasMatchRng As Boolean = False, _
                               Optional ByRef rngLimit As xlRng = Nothing, _
                               Optional ruleExecCon As Boolean = False _
                               )
    Dim recIdx As Integer, colIdx As Integer
    Dim sheetIdx As Integer
    Dim arrTab As ArrayList, arrRow As ArrayList
    Dim bIsNull As Boolean
    Dim bt As CESEnum_BaseType, v As Object
    Dim colNum As Integer, rowNum As Integer, nRecSum As Integer
    Dim rngRet As xlRng
    ' With a match range the limit replaces the field range entirely instead of being intersected
    ' with it as in getFinalRng.
    rngRet = f.rng.clone
    If hasMatchRng Then
      rngRet = rngLimit.clone
    End If
    Dim iFldNum As Integer = 1
    bt = f.BaseType
    rowNum = rngRet.r2 - rngRet.r1 + 1
    colNum = rngRet.c2 - rngRet.c1 + 1
    nRecSum = rowNum * colNum
    ' arrVals rows: 1 kk, 2 relative row, 3 relative column, 4 value; there is one slot per cell
    ' of the block.
    ReDim arrVals(2 + iFldNum + 1, nRecSum)
    recIdx = 1
    sheetIdx = f.sheetId - 1
    arrTab = ArrV(sheetIdx)
    For rowIdx As Integer = 1 To rowNum
      arrRow = arrTab(rngRet.r1 + rowIdx - 1)
      For colIdx = 1 To colNum
        bIsNull = True
        v = CType(arrRow(rngRet.c1 + colIdx - 1), Hashtable)(CType("v", Object))
        ' Row and column are 1-based within rngRet, not sheet positions.
        arrVals(2, recIdx) = rowIdx
        arrVals(3, recIdx) = colIdx
        ' The value is stored before xl_getV runs, so slot 4 holds the cell's raw v.
        arrVals(4, recIdx) = v
        ' zeroIsNull is False, so a numeric 0 counts as a value here, unlike in xl_2_localDb_n.
        xl_getV(v, bt, bIsNull, False)
        ' Same keep rule as xl_2_localDb_n: empty cells are overwritten by the next one, and
        ' ruleExecCon keeps the last cell when nothing else was kept.
        If Not bIsNull OrElse _
          ((rowIdx = rowNum AndAlso colIdx = colNum AndAlso recIdx = 1 AndAlso ruleExecCon <> 0)) Then
          arrVals(1, recIdx) = thisBook.kk
          recIdx += 1
        End If
      Next
    Next
    recNum = recIdx - 1
  End Sub
  ''' <summary>
  ''' Blanks error values, a lone tab and the placeholder character; the empty test runs only when
  ''' the caller passes bIsNull True, and outside dates it can only clear the flag.
  ''' </summary>
  Private Sub xl_getV(ByRef v As Object, ByVal bt As CESEnum_BaseType, Optional ByRef bIsNull As Boolean = False, _
                      Optional ByVal zeroIsNull As Boolean = True)
    Dim bValidDate As Boolean
    If IsError(v) Then v = ""
    If v = "" & vbTab Then v = ""
    If v = CStr(ChrW(&HA1A1S)) Then v = "" '换行会插入一个假空格
    ' Leaving bIsNull unchanged means still empty; a caller sharing one flag across several fields
    ' therefore ends with False if any of them was non-empty.
    If bIsNull And Not IsNothing(v) Then
      If bt = CESEnum_BaseType.vbDouble Then
        If IsNumeric(v) Then
          ' Non-numeric text in a double field leaves bIsNull True.
          If v <> 0 Then
            bIsNull = False
          Else
            If Not zeroIsNull Then bIsNull = False
          End If
        End If
      ElseIf bt = CESEnum_BaseType.vbDate Then
        ' Dates: blank or "0" is invalid; a date string must map to a positive OLE Automation
        ' serial; a plain number is read as such a serial and v is replaced by that Date.
        If Trim(v) = "" OrElse v = "0" Then
          bValidDate = False
        ElseIf IsDate(v) Then
          bValidDate = CDate(v).ToOADate > 0
        ElseIf IsNumeric(v) Then
          If IsDate(Date.FromOADate(CDbl(v))) Then
            bValidDate = True
            v = Date.FromOADate(CDbl(v))
          Else
            bValidDate = False
          End If
        Else
          bValidDate = False
        End If
        If bValidDate Then
          bIsNull = False
        Else
          ' Invalid dates are cleared to Nothing, so the caller stores Nothing rather than the
          ' original text.
          v = Nothing
          bIsNull = True
        End If
      Else
        ' Other types count as non-empty when their text has any length.
        If Len(v) > 0 Then bIsNull = False
      End If
    End If
  End Sub

  ''' <summary>
  ''' Walks the first column (ColFix) or first row (RowFix) of the range and splits each merge it
  ''' meets along that axis, jumping past the merged cells. xlRng is ByRef and grows when a merge
  ''' runs past its end.
  ''' </summary>
  Private Sub xl_UnMerge(ByRef xlRng As xlRng, ByVal flag As ESCore11.CESEnum_TabStyle)
    Dim sh As Integer
    Dim r1 As Long, r2 As Long, c1 As Long, c2 As Long, iLast As Long
    Dim tab As ArrayList
    Dim o As Hashtable

    sh = xlRng.sheetIdx - 1
    tab = moArrV(sh)
    xlRng.getRngInfo(r1, c1, r2, c2)
    Dim iPos As Long, iPos2 As Long
    If flag = ESCore11.CESEnum_TabStyle.Tab_ColFix Then
      iPos = r1 : iLast = r1
      Do While iPos <= r2
        o = tab(CInt(iPos))(c1)
        If o.ContainsKey("rowSpan") Then
          ' E.g. a rowSpan of 3 at row 10 covers rows 10..12, so the walk resumes at row 13.
          iLast = iPos + o("rowSpan") - 1
          xl_UnMerge_Cell(o, flag, sh, CInt(iPos), CInt(c1), tab)
          iPos = iLast + 1
        Else
          iPos += 1
        End If
      Loop
      ' iLast整体工作表合并%
      If iLast > r2 Then
        ' The last merge ran beyond r2, so the range is stretched to cover all of it.
        xlRng.r2 = CInt(iLast)
      End If
    ElseIf flag = ESCore11.CESEnum_TabStyle.Tab_RowFix Then
      iPos = c1 : iLast = c1
      Do While iPos <= c2
        o = tab(CInt(r1))(iPos)
        If o.ContainsKey("colSpan") Then
          iLast = iPos + o("colSpan") - 1
          xl_UnMerge_Cell(o, flag, sh, CInt(r1), CInt(iPos), tab)
          iPos = iLast + 1
        Else
          iPos += 1
        End If
      Loop
      If iLast > c2 Then
        xlRng.c2 = CInt(iLast)
      End If
    End If
  End Sub
  ''' <summary>
  ''' Splits one merge along the record axis; the span key for that axis is removed from the
  ''' top-left cell first, so the copies made below carry only the other span.
  ''' </summary>
  Private Sub xl_UnMerge_Cell(ByRef oCellTopLeft As Hashtable, ByVal flag As ESCore11.CESEnum_TabStyle, ByVal sh As Integer, ByVal r1 As Integer, ByVal c1 As Integer, ByRef arrTab As ArrayList)
    Dim i As Integer, j As Integer, cellRowSpan As Integer, cellColSpan As Integer
    Dim tr As ArrayList, o As Hashtable, o2 As Hashtable
    Dim a As String, t As String, css As String
    cellRowSpan = CInt(getProp(oCellTopLeft, "rowSpan", 1))
    cellColSpan = CInt(getProp(oCellTopLeft, "colSpan", 1))
    Call oCellTopLeft.Remove(CType(IIf(flag = ESCore11.CESEnum_TabStyle.Tab_ColFix, "rowSpan", "colSpan"), Object))
    Dim v As String
    v = CStr(getProp(oCellTopLeft, "v", ""))
    t = CStr(getProp(oCellTopLeft, "txt", ""))
    a = CStr(getProp(oCellTopLeft, "s", ""))
    css = CStr(getProp(oCellTopLeft, "css", ""))

    If Not (mhResult Is Nothing) Then
      ' Records the top-left cell in mhResult when one is set.
      PushMerge(mhResult, sh, r1, c1, v, t, "", CInt(IIf(flag = ESCore11.CESEnum_TabStyle.Tab_ColFix, 0, -1)), CInt(IIf(flag = ESCore11.CESEnum_TabStyle.Tab_RowFix, 0, -1)), "")
    End If
    ' ColFix starts at i=1 and RowFix at j=1, so the top-left cell itself is never replaced; e.g.
    ' ColFix at row 5 with rowSpan 3 and colSpan 2 replaces column c1 of rows 6 and 7.
    For i = 0 + CType(IIf(flag = ESCore11.CESEnum_TabStyle.Tab_ColFix, 1, 0), Object) To cellRowSpan - 1
      tr = CType(arrTab.Item(r1 + i), ArrayList)
      For j = 0 + CType(IIf(flag = ESCore11.CESEnum_TabStyle.Tab_RowFix, 1, 0), Object) To cellColSpan - 1
        o = tr(c1 + j)
        If i <> 0 OrElse j <> 0 Then
          ' Only cells on the merge's leading column (ColFix) or leading row (RowFix) are replaced
          ' by copies; the other cells stay in place.
          If (j = 0 AndAlso flag = ESCore11.CESEnum_TabStyle.Tab_ColFix) _
                OrElse _
                (i = 0 AndAlso flag = ESCore11.CESEnum_TabStyle.Tab_RowFix) Then
            ' Remove and then Insert at c1 + j puts the copy back at the same position.
            tr.Remove(o)
            o2 = CloneObject(oCellTopLeft)
            tr.Insert(c1 + j, o2)
            If Not (mhResult Is Nothing) Then
              PushMerge(mhResult, sh, r1 + i, c1 + j, v, t, a, CInt(IIf(flag = ESCore11.CESEnum_TabStyle.Tab_RowFix, cellRowSpan, -1)), CInt(IIf(flag = ESCore11.CESEnum_TabStyle.Tab_ColFix, cellColSpan, -1)), css)
            End If
          End If
        End If
        ' o is the cell as it was before replacement; the replaced ones are already out of the
        ' row, so only cells still in the list effectively lose their mr (ColFix) or mc offset.
        removeProp(o, CType(IIf(flag = ESCore11.CESEnum_TabStyle.Tab_ColFix, "mr", "mc"), String))
      Next
    Next
  End Sub

  ''' <summary>
  ''' 针对合并格处理相同值合并
  ''' </summary>
  ''' <param name="xlRng"></param>
  ''' <param name="flag"></param>
  ''' <remarks></remarks>
  Friend Sub xl_setMerge(ByRef xlRng As xlRng, ByVal flag As ESCore11.CESEnum_TabStyle)
    Dim sh As Integer
    Dim r1 As Long, r2 As Long, c1 As Long, c2 As Long
    Dim tab As ArrayList
    Dim v As String = String.Empty
    Dim v_next As String

    sh = xlRng.sheetIdx - 1
    tab = moArrV(sh)
    xlRng.getRngInfo(r1, c1, r2, c2)
    Dim r0 As Long, rTmp As Long, i As Long
    ' ColFix walks the rows of column c1; a cell with an mr offset lies inside an existing merge,
    ' so v keeps the previous value and the row extends the current run.
    If flag = ESCore11.CESEnum_TabStyle.Tab_ColFix Then
      v_next = ""
      r0 = r1 : rTmp = r1
      For i = r1 To r2
        Dim iRowSpan As Long
        iRowSpan = CType(IIf(CType(tab(CInt(i))(c1), Hashtable)("mr") Is Nothing, -1, CType(tab(CInt(i))(c1), Hashtable)("mr")), Long)
        If iRowSpan < 0 Then
          v = CType(tab(CInt(i))(c1), Hashtable)("v").ToString
        End If
        ' Runs of equal v span r0..rTmp; when v changes, the previous run is merged across c1..c2
        ' if it covers more than one row and its value is non-empty. E.g. A, A, B merges the two A
        ' rows and leaves B alone.
        If String.Compare(v, v_next) = 0 Then
          rTmp = i
          Continue For
        End If
        If rTmp > r0 AndAlso v_next.Length > 0 Then
          setMergeCell(sh, CInt(r0), CInt(c1), CInt(rTmp), CInt(c2))
        End If
        v_next = v
        r0 = i
        rTmp = i
      Next
      ' Closes the final run, which the loop never reaches a change for.
      If rTmp > r0 AndAlso v.Length > 0 Then
        setMergeCell(sh, CInt(r0), CInt(c1), CInt(rTmp), CInt(c2))
      End If
    ElseIf flag = ESCore11.CESEnum_TabStyle.Tab_RowFix Then
      v_next = ""
      r0 = c1 : rTmp = c1
      ' RowFix does the same across the columns of row r1, merging rows r1..r2; mc offsets are not
      ' consulted here.
      For i = c1 To c2
        v = CType(tab(CInt(r1))(i), Hashtable)("v").ToString
        If String.Compare(v, v_next) = 0 Then
          rTmp = i
          Continue For
        End If
        If rTmp > r0 AndAlso v_next.Length > 0 Then
          setMergeCell(sh, CInt(r1), CInt(r0), CInt(r2), CInt(rTmp))
        End If
        v_next = v
        r0 = i
        rTmp = i
      Next
      If rTmp > r0 AndAlso v.Length > 0 Then
        setMergeCell(sh, CInt(r1), CInt(r0), CInt(r2), CInt(rTmp))
      End If
    End If
  End Sub
  ''' <summary>
  ''' Checks every not-null field of every table: SheetNo gets the 0-based sheet of the first
  ''' failure, bIsValid becomes False, and errSpec collects error entries. A runtime error is passed
  ''' to m_err and the function then returns False.
  ''' </summary>
  Function ValidNotNull_(ByRef bIsValid As Boolean, ByRef SheetNo As Integer, ByRef errSpec As ArrayList) As Boolean
    Dim i As Integer, c As Integer, sh As Integer, colNum As Integer
    Dim t As xlTable
    Dim errPrompt As String = ""

    On Error GoTo errProc
    '
    SheetNo = -1
    bIsValid = True
    '
    For sh = 1 To m_oTabs.Count
      t = m_oTabs.item(CType(sh, Object))
      c = t.SheetId - 1
      colNum = t.fieldNum
      For i = 1 To colNum
        Dim f As xlField
        f = t.item(CType(i, Object))
        If f.notNull Then
          ' Multi-record styles are checked by ValidNotNull_n_, single-record tables by
          ' ValidNotNull_1_.
          If t.Style <> ESCore11.CESEnum_TabStyle.Tab_Single Then
            If Not ValidNotNull_n_(t, t.item(CType(i, Object)), errPrompt, errSpec) Then
              ' In this single-line If both assignments run only for the first failure, so SheetNo
              ' keeps the earliest sheet.
              If bIsValid Then SheetNo = c : bIsValid = False
            End If
          ElseIf t.Style = ESCore11.CESEnum_TabStyle.Tab_Single Or Len(f.notNullPrompt) > 0 Then
            If Not ValidNotNull_1_(t, t.item(CType(i, Object)), errPrompt, errSpec) Then
              If bIsValid Then SheetNo = c : bIsValid = False
            End If
          End If
          ' Stops at the first failure that produced a prompt; failures without one keep scanning
          ' and add more entries to errSpec.
          If Not bIsValid And Len(errPrompt) > 0 Then Return True
        End If
        f = Nothing
      Next
    Next
    Return True
errProc:
    assignErr(m_err, Err.Number, Err.Description, "valid not null")
  End Function

  ''' <summary> ver 4.0
  ''' fld may be empty, if not, it is unique
  ''' pp return the prompt, errSpec is a item of ArrayList errs
  ''' </summary> ver 4.0
  Private Function ValidNotNull_1_(ByRef t As xlTable, ByRef fld As xlField, ByRef pp As String, ByRef errSpec As ArrayList) As Boolean
    Dim rs As IRecordset
    Dim sql As String
    Dim dbc(0) As CESType_dbCol
    ' Counts the rows for the current kk where the field is null, empty or a lone tab; quotes in
    ' kk are doubled for the SQL literal, and the column name replaces @fld.
    sql = "select count(*) from " & t.LocalName & " where kk='" & Replace(thisBook.kk, "'", "''") & "' and "
    sql &= " (@fld is null or @fld='' or @fld='" & vbTab & "') "
    sql = Replace(sql, "@fld", fld.LocalName)
    rs = m_oDba.ExecQuery(sql, dbc)
    ' No such rows means the field passes and pp is left unchanged.
    If rs.Fields(0) = 0 Then Return True
    pp = fld.notNullPrompt
    Dim herr As Hashtable
    herr = New Hashtable
    ' The entry points at the field's top-left cell on its 0-based sheet with err "*", plus the
    ' prompt under "pp" or, without one, the field name under "f".
    herr.Add("t", t.SheetId - 1)
    herr.Add("r", fld.rng.r1)
    herr.Add("c", fld.rng.c1)
    herr.Add("err", "*")
    If pp <> "" Then
      herr.Add("pp", pp)
    Else
      herr.Add("f", fld.FldName)
    End If
    errSpec.Add(herr)
    Return False
  End Function
#End Region

End Class
