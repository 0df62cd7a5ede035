' Splits and rebuilds merged cell areas in the per-sheet cell grid and checks that required fields
' are filled. It also clears field ranges and the database rows tied to them. Every grid routine
' reads the same moArrV sheet arrays, indexed by the zero-based sheet number (sheetIdx - 1). Those
' arrays hold rows of cell Hashtables keyed "v", "mr", "mc", "src" and others. ValidNotNull_ runs
' one of two query helpers per required field and collects their error entries into errSpec.
' Rule_clearFlds sends each named field's range to ClearRngVal, and Rule_clearDD cascades deletes
' through three dependent tables.
Option Strict Off
Option Explicit On

Imports ESCommon
Imports ESCore11
Imports zenvoRia

Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic

Imports ESWeb10.ESWeb10.BaseBook

Partial Public Class BaseBook

    ''' <summary>
    ''' Splits a merged block along one direction: moCol_ rebuilds rows 1..rowSpan-1 and moRow_
    ''' rebuilds columns 1..colSpan-1, and the top-left cell keeps the span on the other axis. Each
    ''' rebuilt leading cell gets a copy of the top-left cell. When mhResult is set, every split is
    ''' also passed to PushMerge.
    ''' </summary>
    Private Sub xl_UnMerge_Cell(ByRef oCellTopLeft As Hashtable, ByVal flag As CESEnum_TabStyle, ByVal sh As Integer, ByVal r1 As Integer,
            ByVal c1 As Integer, ByRef arrTab As ArrayList)

        Dim oCells As ArrayList
        Dim j, nCols As Integer
        Dim css As String
        Dim oRowCell, oNewCell As Hashtable
        Dim i As Integer
        ' Both spans default to 1 when the cell has no span key, so a block with no spans only
        ' visits the top-left cell.
        Dim mSpan As Integer = PubWeb.getProp(oCellTopLeft, "rowSpan", 1)
        nCols = PubWeb.getProp(oCellTopLeft, "colSpan", 1)
        ' The span being split is dropped before cloning, so every clone keeps only the span on
        ' the other axis and still covers the same width or height.
        oCellTopLeft.Remove(IIf(flag = CESEnum_TabStyle.moCol_, "rowSpan", "colSpan"))
        Dim v As String = PubWeb.getProp(oCellTopLeft, "v", "")
        Dim txt As String = PubWeb.getProp(oCellTopLeft, "txt", "")
        Dim s As String = PubWeb.getProp(oCellTopLeft, "s", "")
        css = PubWeb.getProp(oCellTopLeft, "css", "")
        If Not mhResult Is Nothing Then
            PubWeb.PushMerge(mhResult, sh, r1, c1, v, txt, "", IIf(flag = CESEnum_TabStyle.moCol_, 0, -1), IIf(flag = CESEnum_TabStyle.moRow_, 0, -1), "")
        End If
        ' Row 0 is skipped for moCol_ (and column 0 for moRow_ on the inner loop), because the
        ' top-left row or column already holds the original cell.
        For i = 0 + IIf(flag = CESEnum_TabStyle.moCol_, 1, 0) To mSpan - 1 'Row
            oCells = arrTab(r1 + i)
            For j = 0 + IIf(flag = CESEnum_TabStyle.moRow_, 1, 0) To nCols - 1 'column
                oRowCell = oCells(c1 + j)
                ' Reached only when both loops start at 0, which means a flag other than moCol_ or
                ' moRow_; the top-left cell is left untouched.
                If i = 0 And j = 0 Then
                ElseIf (j = 0 And flag = CESEnum_TabStyle.moCol_) Or (i = 0 And flag = CESEnum_TabStyle.moRow_) Then
                    ' The leading cell of each new row (moCol_) or column (moRow_) is replaced in
                    ' place at the same index, so later column indexes in the row do not shift.
                    oCells.Remove(oRowCell)
                    oNewCell = PubWeb.CloneObject(oCellTopLeft, 1)
                    oCells.Insert(c1 + j, oNewCell)
                    If Not mhResult Is Nothing Then
                        PubWeb.PushMerge(mhResult, sh, r1 + i, c1 + j, v, txt, s, _
                            IIf(flag = CESEnum_TabStyle.moRow_, mSpan, -1), IIf(flag = CESEnum_TabStyle.moCol_, nCols, -1), css)
                    End If
                End If
                ' Every other visited cell only loses its "mr" (moCol_) or "mc" (moRow_) marker,
                ' which makes it an ordinary cell again.
                PubWeb.removeProp(oRowCell, IIf(flag = CESEnum_TabStyle.moCol_, "mr", "mc"))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Scans the range's key column (moCol_) or key row (moRow_) and merges each run of two or more
    ''' equal, non-empty values. A moCol_ merge spans the range's full column width and a moRow_
    ''' merge its full row height.
    ''' </summary>
    Friend Sub xl_setMerge(ByRef xlRng As xlRng, ByVal flag As CESEnum_TabStyle)

        Dim Sheetn As Integer
        Dim iListTop, iListTail As Long, jY As Long, iX As Long, iYtail As Long
        Dim curVal As String = String.Empty
        Dim prevVal As String
        Dim arrTab As ArrayList
        Dim TabRow As Long
        Dim iMixh As Long
        Dim mrVal As Long
        ''''''''''''''''''''''''''''''''''''''
        'find the top row in the same list
        '''''''''''''''''''''''''''''''''''''''
        Sheetn = xlRng.sheetIdx - 1
        arrTab = moArrV(Sheetn)
        ' Fills the ByRef bounds: iX..iYtail are the rows and jY..iListTail the columns, as the
        ' two loops below use them.
        xlRng.getRngInfo(iX, jY, iYtail, iListTail, -1)
        If flag = CESEnum_TabStyle.moCol_ Then
            prevVal = ""
            iMixh = iX
            iListTop = iX
            For TabRow = iX To iYtail
                ' A cell that already carries an "mr" marker of zero or more keeps curVal from the
                ' row above, so cells inside an existing vertical merge extend the current run.
                mrVal = IIf(CType(arrTab(TabRow)(jY), Hashtable)("mr") Is Nothing, -1, CType(arrTab(TabRow)(jY), Hashtable)("mr"))
                If mrVal < 0 Then curVal = CType(arrTab(TabRow)(jY), Hashtable)("v").ToString
                ' Worked run: values A,A,B,B,B in rows 5..9 merge rows 5..6 when B first appears,
                ' then rows 7..9 after the loop.
                If String.Compare(curVal, prevVal) = 0 Then
                    iListTop = TabRow
                Else
                    ' prevVal starts empty, so a run of empty values is never merged, and a run of
                    ' one row (iListTop = iMixh) is skipped.
                    If iListTop > iMixh And prevVal.Length > 0 Then
                        setMergeCell(Sheetn, iMixh, jY, iListTop, iListTail)
                    End If
                    prevVal = curVal
                    iMixh = TabRow
                    iListTop = TabRow
                End If
            Next
            ' Closes the last run. This reached merge always ended on an equal comparison, so
            ' curVal equals prevVal here.
            If (iListTop > iMixh) And (curVal.Length > 0) Then
                setMergeCell(Sheetn, iMixh, jY, iListTop, iListTail)
            End If
        ElseIf flag = CESEnum_TabStyle.moRow_ Then
            prevVal = ""
            iMixh = jY
            iListTop = jY
            For TabRow = jY To iListTail
                ' The row-wise scan does not consult "mc" markers; each cell's own "v" is
                ' compared.
                curVal = CType(arrTab(iX)(TabRow), Hashtable)("v").ToString
                If String.Compare(curVal, prevVal) = 0 Then
                    iListTop = TabRow
                Else
                    If (iListTop > iMixh) And (prevVal.Length > 0) Then
                        setMergeCell(Sheetn, iX, iMixh, iYtail, iListTop)
                    End If
                    prevVal = curVal
                    iMixh = TabRow
                    iListTop = TabRow
                End If
            Next
            If (iListTop > iMixh) And (curVal.Length > 0) Then
                setMergeCell(Sheetn, iX, iMixh, iYtail, iListTop)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets bIsValid and SheetNo (the zero-based sheet of the first failure) and appends one
    ''' errSpec entry per blank cell found. It returns True when the checks complete and the default
    ''' False when a runtime error reaches err_.
    ''' </summary>
    Public Function ValidNotNull_(ByRef bIsValid As Boolean, ByRef SheetNo As Integer, ByRef errSpec As ArrayList) As Boolean

        Dim i, j, k, nFld As Integer
        Dim tmpT As xlTable
        Dim pp As String = ""
        Dim fld As xlField
        On Error GoTo err_
        SheetNo = -1
        bIsValid = True
        For j = 1 To m_oTabs.Count()
            tmpT = m_oTabs.item(j) 'xltable'
            i = tmpT.SheetId - 1
            nFld = tmpT.fieldNum
            For k = 1 To nFld
                fld = tmpT(k)
                If fld.notNull Then
                    If tmpT.Style <> CESEnum_TabStyle.None Then
                        ' List-style tables (moCol_, moRow_, DHTML_) are checked row by row;
                        ' single-record tables go through ValidNotNull_1_ in the else branch.
                        If Not ValidNotNull_n_(tmpT, tmpT(k), pp, errSpec) Then
                            If bIsValid Then
                                SheetNo = i
                                bIsValid = False
                            End If
                        End If
                    Else
                        ' Inside the else branch Style is always None, so this test always passes.
                        If tmpT.Style = CESEnum_TabStyle.None Or Len(fld.notNullPrompt) > 0 Then
                            If Not ValidNotNull_1_(tmpT, tmpT(k), pp, errSpec) Then
                                If bIsValid Then
                                    SheetNo = i
                                    bIsValid = False
                                End If
                            End If
                        End If
                    End If
                    ' pp is filled only by a failing helper. A failure on a field with a prompt
                    ' stops the scan at once, while failures without a prompt keep collecting
                    ' errors from later fields.
                    If Not bIsValid And Len(pp) > 0 Then
                        Return True
                    End If
                End If
                fld = Nothing
            Next
        Next
        Return True
' After assignErr the function falls off its end and returns False.
err_:
        assignErr(m_err, Err.Number, Err.Description, "valid not null")
    End Function


    ''' <summary>
    ''' Counts this book's rows whose field is NULL, empty or a single tab. On zero it returns True;
    ''' otherwise it adds one error at the field range's top-left cell and returns False.
    ''' </summary>
    Private Function ValidNotNull_1_(ByRef t As xlTable, ByRef fld As xlField,
        ByRef pp As String, ByRef errSpec As ArrayList) As Boolean
        Dim oSql As String
        Dim dbRows As IRecordset
        Dim dbcols(0) As CESType_dbCol, err As Hashtable

        ' The book key has single quotes doubled. The field's LocalName replaces every @fld
        ' placeholder.
        oSql = "select count(*) from " & t.LocalName & " where kk='" & Replace(thisBook.kk, "'", "''") & "' and "
        oSql = oSql & " (@fld is null or @fld='' or @fld='" & vbTab & "') "
        oSql = Replace(oSql, "@fld", fld.LocalName)
        dbRows = m_oDba.ExecQuery(oSql, dbcols, "", 0, 0, False)

        If dbRows.Fields(0) = 0 Then
            Return True
        End If
        ' Setting pp tells ValidNotNull_ that this failure carries a prompt; an empty prompt makes
        ' the entry carry the field name under "f" instead.
        pp = fld.notNullPrompt

        err = New Hashtable
        err.Add("t", t.SheetId - 1)
        err.Add("r", CType(fld.rng, xlRng).r1)
        err.Add("c", CType(fld.rng, xlRng).c1)
        err.Add("err", "*")
        If pp <> "" Then
            err.Add("pp", pp)
        Else
            err.Add("f", CType(fld, xlField).FldName)
        End If
        errSpec.Add(err)
        Return False
    End Function


    ''' <summary>
    ''' Lists every blank row (and column for DHTML_) of a list-style table and adds one error per
    ''' record, mapped to its sheet cell. It returns False if any record was found.
    ''' </summary>
    Private Function ValidNotNull_n_(ByRef t As xlTable, ByRef fld As xlField,
            ByRef pp As String, ByRef errSpec As ArrayList) As Boolean

        Dim tmpCN As Integer
        Dim dbRows As IRecordset
        Dim dbcols(0) As CESType_dbCol, oSQl As String
        Dim tmpSheetNo As Integer
        Dim tmpR, tmpC As Integer, tmpTC As Integer
        Dim err As Hashtable

        ' DHTML_ tables are addressed by both rn and cn, and the other list styles only by rn. The
        ' ordering makes the errors follow sheet order.
        If t.Style <> CESEnum_TabStyle.DHTML_ Then
            oSQl = "select rn from " & t.LocalName & " where kk='" & Replace(thisBook.kk, "'", "''") & "' and "
            oSQl = oSQl & " (@fld is null or @fld='' or @fld='" & vbTab & "') order by rn "
        Else
            oSQl = "select rn,cn from " & t.LocalName & " where kk='" & Replace(thisBook.kk, "'", "''") & "' and "
            oSQl = oSQl & " (@fld is null or @fld='' or @fld='" & vbTab & "') order by rn,cn "
        End If
        oSQl = Replace(oSQl, "@fld", fld.LocalName)
        dbRows = m_oDba.ExecQuery(oSQl, dbcols, "", 0, 0, False)

        If dbRows.RowCount = 0 Then
            Return True
        End If
        pp = fld.notNullPrompt
        tmpSheetNo = t.SheetId - 1
        ' Starting from the range's top-left cell keeps the fixed axis right: moCol_ moves only
        ' the row, moRow_ moves only the column.
        tmpR = fld.rng.r1 : tmpC = fld.rng.c1
        Do While Not dbRows.EOF
            ' rn and cn are 1-based; for example, a field range starting at row 4 with rn = 3 puts
            ' the error on row 6.
            tmpTC = dbRows.Fields(0, 1) - 1
            If t.Style = CESEnum_TabStyle.DHTML_ Then tmpCN = dbRows.Fields(1, 1) - 1
            If t.Style = CESEnum_TabStyle.moCol_ Then
                tmpR = fld.rng.r1 + tmpTC
            ElseIf t.Style = CESEnum_TabStyle.moRow_ Then
                tmpC = fld.rng.c1 + tmpTC
            Else
                tmpR = fld.rng.r1 + tmpTC
                tmpC = fld.rng.c1 + tmpCN
            End If
            err = New Hashtable
            err.Add("t", tmpSheetNo)
            err.Add("r", tmpR)
            err.Add("c", tmpC)
            err.Add("err", "*")
            If pp <> "" Then
                err.Add("pp", pp)
            Else
                err.Add("f", CType(fld, xlField).FldName)
            End If
            errSpec.Add(err)
            dbRows.moveNext()
        Loop
        Return False
    End Function

    ''' <summary>
    ''' Maps a field base type to a storage type: bInt gives dbInt, bMoney gives dbMoney, and every
    ''' other type gives dbString.
    ''' </summary>
    Private Function dbType_(ByVal bt As CESEnum_BaseType) As CESEnum_DataType
        If bt = CESEnum_BaseType.bInt Then
            Return CESEnum_DataType.dbInt
        ElseIf bt = CESEnum_BaseType.bMoney Then
            Return CESEnum_DataType.dbMoney
        ElseIf bt = CESEnum_BaseType.bString Then
            Return CESEnum_DataType.dbString
        ElseIf bt = CESEnum_BaseType.bArea Then
            Return CESEnum_DataType.dbString
        ElseIf bt = CESEnum_BaseType.bLink Then
            Return CESEnum_DataType.dbString
        ElseIf bt = CESEnum_BaseType.bPicture Then
            Return CESEnum_DataType.dbString
        Else
            Return CESEnum_DataType.dbString
        End If
    End Function

    ''' <summary>
    ''' Walks every cell of the range and, through ProcOneCell_, erases values (clearVal), unlocks
    ''' (unlockRng) or handles dropdown data (clearDD). valChanged reports whether any non-empty
    ''' value was erased. Picture and link values also have their stored rows removed.
    ''' </summary>
    Friend Sub ClearRngVal(ByRef f As xlField, ByRef xlRng As xlRng,
            Optional ByVal unlockRng As Boolean = False, Optional ByRef valChanged As Boolean = False,
            Optional ByVal clearVal As Boolean = True, Optional ByVal clearDD As Boolean = False)

        Dim sheetN As Integer
        Dim arr As ArrayList, arrRow As ArrayList
        Dim jj As Integer, ii As Integer
        Dim cel As Hashtable, cellV As String, bt As CESEnum_BaseType
        Dim picItems As New ArrayList
        Dim tbl As String, item As Object()

        bt = f.BaseType
        valChanged = False
        sheetN = xlRng.sheetIdx - 1
        arr = moArrV(sheetN)
        For ii = xlRng.r1 To xlRng.r2
            arrRow = arr(ii)
            For jj = xlRng.c1 To xlRng.c2
                cel = arrRow(jj)
                ' Cells carrying "mr" or "mc" merge markers are skipped, so only cells without
                ' these markers are changed.
                If Not (cel.ContainsKey("mr") OrElse cel.ContainsKey("mc")) Then

                    cellV = cel("v")
                    ' A cell is processed when it has a value to erase, or when unlocking or
                    ' dropdown clearing was asked for even with clearVal off.
                    If (clearVal AndAlso cellV.ToString <> "") OrElse unlockRng OrElse clearDD Then 'erase
                        If clearVal AndAlso cellV.ToString <> "" Then
                            valChanged = True
                            Select Case bt
                                Case CESEnum_BaseType.bPicture, CESEnum_BaseType.bLink
                                    picItems.Add(New Object() {cellV, ii, jj})
                            End Select
                            cellV = ""
                            If Not cel("src") Is Nothing Then cel("src") = ""
                        End If
                        ' cellV is either emptied above or still the old value, so unlock and
                        ' dropdown handling can run without erasing content.
                        ProcOneCell_(cel, cellV, f, False, sheetN, ii, jj, False, False, "", 0, unlockRng, clearDD)
                    End If
                End If
            Next
        Next
        If (bt = CESEnum_BaseType.bPicture OrElse bt = CESEnum_BaseType.bLink) AndAlso
            picItems.Count > 0 Then
            tbl = IIf(bt = CESEnum_BaseType.bPicture, "case_pic", "case_link")
            For Each item In picItems
                ' Each erased picture or link value deletes the row in case_pic or case_link that
                ' matches this book, the old value as name, and its cell position.
                thisConn.conn.Execute("delete from " & tbl & " where kk='" & Replace(thisBook.kk, "'", "''") _
                    & "' and name = '" & Replace(CStr(item(0)), "'", "''") _
                    & "' and r = " & CInt(item(1)) & " and c = " & CInt(item(2)))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Clears each comma-separated field of clearFlds through ClearRngVal, first narrowing
    ''' list-table ranges. It then queues the field's trigger rules when a value was erased.
    ''' </summary>
    Friend Sub Rule_clearFlds(ByRef hFldCleared As Scripting.Dictionary, ByRef t As xlTable, _
            ByVal clearFlds As String, Optional ByVal fillOp As Enum_RuleFillOp = 0, Optional ByVal hasMatchRng As Boolean = False, Optional ByRef rngLimit As xlRng = Nothing, _
            Optional startRn As Integer = 1, Optional ByVal rcFlag As CESEnum_TabStyle = CESEnum_TabStyle.moCol_, Optional ByVal withDD As Boolean = False, _
            Optional ByVal lockFlds As String = "")
        If Len(clearFlds) = 0 Then Exit Sub
        Dim flds As Object
        Dim i As Integer, fldName As String, fld As xlField, xlRngX As xlRng, valChanged As Boolean
        Dim b4NewDatarow As Boolean

        flds = Split(clearFlds, ",")
        ' This flag becomes ClearRngVal's clearVal, so values are erased only for copyValueFrom,
        ' or for clickButton with withDD; other operations only unlock or clear dropdowns.
        b4NewDatarow = (fillOp = Enum_RuleFillOp.copyValueFrom OrElse (fillOp = Enum_RuleFillOp.clickButton AndAlso withDD))
        For i = 0 To UBound(flds)
            fldName = flds(i)
            ' Fields already listed in hFldCleared are skipped; this routine only reads the
            ' dictionary.
            If hFldCleared.Exists(fldName) Then Continue For
            fld = t(fldName)

            xlRngX = fld.rng.clone
            If t.Style <> CESEnum_TabStyle.None Then
                ' The field range is intersected with rngLimit on the list axis. If the two do not
                ' overlap, the start ends past the end and ClearRngVal visits no cells.
                If hasMatchRng Then
                    If t.Style = CESEnum_TabStyle.moCol_ Then
                        xlRngX.r1 = Math.Max(xlRngX.r1, rngLimit.r1)
                        xlRngX.r2 = Math.Min(xlRngX.r2, rngLimit.r2)
                    ElseIf t.Style = CESEnum_TabStyle.moRow_ Then
                        xlRngX.c1 = Math.Max(xlRngX.c1, rngLimit.c1)
                        xlRngX.c2 = Math.Min(xlRngX.c2, rngLimit.c2)
                    ElseIf t.Style = CESEnum_TabStyle.DHTML_ Then
                        xlRngX.r1 = Math.Max(xlRngX.r1, rngLimit.r1)
                        xlRngX.r2 = Math.Min(xlRngX.r2, rngLimit.r2)
                        xlRngX.c1 = Math.Max(xlRngX.c1, rngLimit.c1)
                        xlRngX.c2 = Math.Min(xlRngX.c2, rngLimit.c2)
                    End If
                Else
                    ' Without a match range, the first startRn-1 records are kept; for example, r1
                    ' = 10 with startRn = 3 clears from row 12. DHTML_ tables use rcFlag to choose
                    ' the axis.
                    If startRn > 1 Then
                        If Not (fillOp = Enum_RuleFillOp.clickButton OrElse fillOp = Enum_RuleFillOp.setNull) Then
                            If t.Style = CESEnum_TabStyle.moCol_ Or _
                                (t.Style = CESEnum_TabStyle.DHTML_ And rcFlag = CESEnum_TabStyle.moCol_) Then
                                xlRngX.r1 = xlRngX.r1 + startRn - 1
                            ElseIf t.Style = CESEnum_TabStyle.moRow_ Or _
                                (t.Style = CESEnum_TabStyle.DHTML_ And rcFlag = CESEnum_TabStyle.moRow_) Then
                                xlRngX.c1 = xlRngX.c1 + startRn - 1
                            End If
                        End If
                    End If
                End If
            End If
            ' Unlocking is requested for every field whose EditStyle is zero or more.
            ClearRngVal(fld, xlRngX, (fld.EditStyle >= 0), valChanged, b4NewDatarow, withDD)
            If valChanged AndAlso Len(fld.triggerRule) > 0 AndAlso b4NewDatarow Then
                m_oRuleAgent.appendRules(fld.triggerRule, False)
            End If
        Next
        If IsArray(flds) Then flds = Nothing
    End Sub

    ''' <summary>
    ''' Deletes the dropdown reference rows of one field for this book, limited to the matched rows
    ''' and columns when a match range is given. It then removes case_dd and case_dd_v rows that no
    ''' longer have a referencing row.
    ''' </summary>
    Friend Sub Rule_clearDD(ByRef t As xlTable, ByVal clearFlds As String, Optional ByVal hasMatchRng As Boolean = False, Optional ByRef rngLimit As xlRng = Nothing)
        Dim ddfld As xlField, sql As String
        Dim c1 As Integer, c2 As Integer, r1 As Integer, r2 As Integer

        ddfld = t(clearFlds)
        If t.Style <> CESEnum_TabStyle.None And hasMatchRng Then
            If t.Style = CESEnum_TabStyle.moCol_ Then
                ' Bounds are converted to 1-based record numbers relative to the field range; for
                ' example, field rows 5..20 with limit rows 8..12 give rn 4..8.
                r1 = Math.Max(ddfld.rng.r1, rngLimit.r1) - ddfld.rng.r1 + 1
                r2 = Math.Min(ddfld.rng.r2, rngLimit.r2) - ddfld.rng.r1 + 1
            ElseIf t.Style = CESEnum_TabStyle.moRow_ Then
                c1 = Math.Max(ddfld.rng.c1, rngLimit.c1) - ddfld.rng.c1 + 1
                c2 = Math.Min(ddfld.rng.c2, rngLimit.c2) - ddfld.rng.c1 + 1
            ElseIf t.Style = CESEnum_TabStyle.DHTML_ Then
                r1 = Math.Max(ddfld.rng.r1, rngLimit.r1) - ddfld.rng.r1 + 1
                r2 = Math.Min(ddfld.rng.r2, rngLimit.r2) - ddfld.rng.r1 + 1
                c1 = Math.Max(ddfld.rng.c1, rngLimit.c1) - ddfld.rng.c1 + 1
                c2 = Math.Min(ddfld.rng.c2, rngLimit.c2) - ddfld.rng.c1 + 1
            End If
        End If
        sql = "delete from case_dd_rf where kk='" & Replace(thisBook.kk, "'", "''") & "' and rtfId=" & CType(ddfld, xlField).fldId
        ' A bound left at 0 (no match range, or an axis the style does not use) adds no filter, so
        ' that axis is deleted in full.
        If r1 > 0 Then sql = sql & " and (rn>=" & r1 & " and rn<=" & r2 & ")"
        If c1 > 0 Then sql = sql & " and (cn>=" & c1 & " and cn<=" & c2 & ")"
        thisConn.conn.Execute(sql)
        ' The orphan cleanup runs only after references were actually deleted, and each step only
        ' if the one before it removed rows.
        If thisConn.conn.AffectedRows > 0 Then
            sql = "delete from case_dd where kk='" & Replace(thisBook.kk, "'", "''") _
                & "' and not exists (select * from case_dd_rf f where case_dd.kk=f.kk and case_dd.cboName=f.cboName) "
            thisConn.conn.Execute(sql)
            If thisConn.conn.AffectedRows > 0 Then
                sql = "delete from case_dd_v where kk='" & Replace(thisBook.kk, "'", "''") _
                    & "' and not exists (select * from case_dd d where d.kk=case_dd_v.kk and d.cboName=case_dd_v.cboName) "
                thisConn.conn.Execute(sql)
            End If
        End If
    End Sub

End Class
