' Copies query results and dropdown bindings into the per-sheet cell store `moArrV`, and reads
' sheet XML for hidden rows, hidden columns and sizes. `moArrV` is indexed as sheet (zero-based),
' then row, then column, and each cell is a Hashtable. The data and dropdown paths both find their
' target cells from a field's `rng` and the table's style, then pass each cell to `ProcOneCell_`.
' The XML readers add one entry per call to the `m_oRows*` and `m_oColsHidden` lists, so those
' lists stay aligned by sheet only if the readers are called once per sheet, in sheet order.
Option Strict Off
Option Explicit On 

Imports zenvoRia
Imports System.Xml
Imports ESCommon
Imports ESCore11
Imports ESSa11
Imports ESWeb10.ESWeb10.inc.pubfunc

Imports System.Runtime.InteropServices


Partial Public Class BaseBook

    ''' <summary>
    ''' Writes one recordset into the cells of table `t`. In `GetRows` output, field 0 holds each
    ''' record's row number, and for KeepBoth tables field 1 holds its column number. The loop
    ''' therefore starts at data field `startCn`. Fields absent from `t` are skipped, and a merged
    ''' field is unmerged before its cells are written and merged again afterwards.
    ''' </summary>
    Friend Sub showData_match(ByVal t As xlTable, Optional ByVal CallOnOpenCase As Boolean = False, Optional ByVal flds As String = "", _
        Optional ByVal withmark As Boolean = False, Optional ByVal formulaFlds As String = "", _
        Optional ByVal lockFlds As String = "", Optional ByVal isCleared As Boolean = False)

        Dim startRn As Integer, MaxRnNofilter As Integer

        Dim rsData As IRecordset = showData_getRs(t, flds, withmark, True, startRn, MaxRnNofilter, "")
        If rsData.EOF Then Exit Sub
        Dim startCn As Integer = IIf(t.Style = CESEnum_TabStyle.KeepBoth, 2, 1)
        Dim mxCn As Integer = rsData.FieldCount
        Dim rsV As Object = CType(rsData, RS_Local).Instance.GetRows()

        Dim tabStyle As CESEnum_TabStyle = t.Style

        ' `mxRn` is the span of row numbers, not the record count. For example, records numbered 3
        ' to 7 give 7 - 3 + 1 = 5. A first row number of 0 is treated as 1 when computing the
        ' start of the range.
        Dim mxRn As Integer = rsData.RowCount, startRn2 As Integer
        startRn2 = rsV(0, 0)
        If startRn2 = 0 Then startRn2 = 1
        mxRn = rsV(0, mxRn - 1) - rsV(0, 0) + 1

        Dim startRn0 As Integer, MaxRn0 As Integer
        ' Only KeepBoth tables need a column count and start for the range. The count is the
        ' unfiltered maximum from `showData_getRs` minus the start, plus one.
        If tabStyle = CESEnum_TabStyle.KeepBoth Then
            startRn0 = startRn
            MaxRn0 = MaxRnNofilter - startRn + 1
        Else
            MaxRn0 = 1
        End If
        Dim sheetId As Integer = t.SheetId - 1
        Dim arrSheet As Object = moArrV(sheetId)
        ' The second dimension of the `GetRows` array indexes records, so this is the index of the
        ' last record.
        Dim cnMaxOfArr As Integer = UBound(rsV, 2)
        For rfOrder As Integer = startCn To mxCn - 1
            Dim fn As String = rsData.FieldName(rfOrder)
            Dim ft As CESEnum_BaseType
            Dim f As xlField = t(fn)
            If f Is Nothing Then GoTo label_NextF
            ft = f.BaseType
            Dim isFml As Boolean
            isFml = inc.pubfunc.f_itemExists(fn, formulaFlds, ",")
            Dim lock As Boolean
            If Len(lockFlds) > 0 Then
                lock = inc.pubfunc.f_itemExists(fn, lockFlds, ",")
            Else
                lock = False
            End If
            Dim xlRng As xlRng
            xlRng = GetXlRngOnFld_(f, tabStyle, mxRn, startRn2, MaxRn0, startRn0)
            If f.isMerge AndAlso thisBook.Visible Then xl_UnMerge(xlRng, tabStyle)

            For rn As Integer = 0 To cnMaxOfArr
                Dim v As Object = rsV(rfOrder, rn)
                Dim r As Integer, c As Integer
                ' Each record's number is an offset from the field's first cell. In a KeepLeft
                ' table, record number 3 with `r1` = 10 lands in sheet row 12, in the field's
                ' first column.
                If tabStyle = CESEnum_TabStyle.KeepLeft Then
                    r = rsV(0, rn) + f.rng.r1 - 1
                    c = f.rng.c1
                ElseIf tabStyle = CESEnum_TabStyle.KeepTop Then
                    r = f.rng.r1
                    c = rsV(0, rn) + f.rng.c1 - 1
                Else
                    r = rsV(0, rn) + f.rng.r1 - 1
                    c = rsV(1, rn) + f.rng.c1 - 1
                End If

                Dim arrRow As ArrayList = arrSheet(r)
                Dim h As Hashtable = arrRow(c)
                ProcOneCell_(h, v, f, CallOnOpenCase, sheetId, r, c, lock, False, "", 0, False, False)
            Next
            If f.isMerge AndAlso thisBook.Visible Then xl_setMerge(xlRng, tabStyle)
label_NextF:
        Next
        rsData = Nothing
    End Sub

    ''' <summary>
    ''' Saves table `tLocalName` to the local database, then shows it again in `orderBy` order. On
    ''' failure it raises the error stored in `m_err`, and an empty table ends the method.
    ''' </summary>
    Friend Sub showData_Reorder(ByVal tLocalName As String, ByVal orderBy As String)
        Dim removeRn As Long
        Dim t As xlTable = m_oTabs.item(tLocalName)
        If Not xl_2_localDb_nx(t, "", False, Nothing, False) Then Err.Raise(m_err.Number, , m_err.Description)
        If t.MaxRn = 0 Then Exit Sub

        ' `removeRn` starts at 0 and is passed to `showData_n_`. The cells below are cleared only
        ' when `MaxRn` still exceeds it after that call.
        showData_n_(t, False, "", "", 1, "", removeRn, orderBy, False)
        If t.MaxRn > removeRn Then
            Dim r As xlRng
            r = t(1).rng.clone

            ' The clearing range is the first field's range shifted by `removeRn`. For example,
            ' `r1` = 5, `removeRn` = 2 and `MaxRn` = 10 give rows 7 to 17. For styles other than
            ' KeepLeft and KeepTop, the range is left unchanged.
            If t.Style = CESEnum_TabStyle.KeepLeft Then
                r.r1 = CInt(r.r1 + removeRn)
                r.r2 = CInt(r.r1 + t.MaxRn)
            ElseIf t.Style = CESEnum_TabStyle.KeepTop Then
                r.c1 = CInt(r.c1 + removeRn)
                r.c2 = CInt(r.c1 + t.MaxRn)
            Else
            End If

            Dim ados As Scripting.Dictionary
            ados = New Scripting.Dictionary
            Rule_clearFlds(ados, t, t.fldsList, Enum_RuleFillOp.CLEAR, True, r, 1, CESEnum_TabStyle.KeepLeft, False, "")
        End If
    End Sub

    ''' <summary>
    ''' Applies the dropdown bindings for the current `kk` that are still flagged waiting, then
    ''' clears the flag. The update runs only after every row has been bound, so an exception while
    ''' binding leaves all of them waiting. When the join returns no rows, the update is not run at
    ''' all.
    ''' </summary>
    Friend Sub showData_dd_(Optional ByVal CallOnOpenCase As Boolean = True)
        Dim pa(1) As CESType_dbCol
        DBPub.SetDbCol(pa(1), thisBook.kk, "kk", CESEnum_DataType.dt_Int, False, "=", False, False)
        Dim sql As String
        sql = "select ddf.*,dd.canEdit "
        sql = sql & " from case_dd_rf ddf, case_dd dd "
        sql = sql + " where ddf.kk=? and ddf.kk=dd.kk and ddf.cboName=dd.cboName and dd.waiting=1 "
        Dim rs As IRecordset = m_oDba.ExecQuery(sql, pa, "", 0, 0, False)
        If rs.EOF Then Exit Sub
        While Not rs.EOF
            dd_bindToFld_(rs.Fields("rttId"), rs.Fields("rtfId"), rs.Fields("rn", 0), rs.Fields("cn", 0), rs.Fields("cboName"), rs.Fields("canEdit") <> 0, CallOnOpenCase)
            rs.moveNext()
        End While
        sql = "update case_dd set waiting=0 where kk=? and waiting=1"
        m_oDba.ExecSql(sql, pa, Nothing, False, 1)
    End Sub
    ''' <summary>
    ''' Resolves the target field in one of two ways. It first tries table key "T" plus `rttId` with
    ''' field key "F" plus `rtfId`. If that table is missing, it looks the field up by id across all
    ''' tables and uses the field's parent table. If the field is not found either way, the method
    ''' returns without doing anything.
    ''' </summary>
    Private Sub dd_bindToFld_(ByVal rttId As Long, ByVal rtfId As Long, ByVal rn As Long, ByVal cn As Long, ByVal nameOnSheet As String, _
                    ByVal canEdit As Boolean, Optional ByVal CallOnOpenCase As Boolean = True)
        Dim t As xlTable = m_oTabs.item("T" & rttId)
        Dim f As xlField
        If t Is Nothing Then
            f = m_oTabs.GetFld(rtfId)
            If f Is Nothing Then
                Exit Sub
            End If
            t = f.Parent
        Else
            f = t("F" & rtfId)
            If f Is Nothing Then
                Exit Sub
            End If
        End If
        Dim r1 As Long, r2 As Long, c1 As Long, c2 As Long
        f.rng.getRngInfo(r1, c1, r2, c2, -1)
        ' Narrows the field's range to the cells to bind. A Fixed table uses only the first cell.
        ' In the other styles, `rn` and `cn` greater than 0 select a single row or column; for
        ' example, `r1` = 4 with `rn` = 3 gives row 6. A value of 0 keeps the field's whole span
        ' in that direction.
        If t.Style = CESEnum_TabStyle.Fixed Then
            r2 = r1
            c2 = c1
        ElseIf t.Style = CESEnum_TabStyle.KeepLeft Then
            c2 = c1
            If rn > 0 Then
                r1 = r1 + rn - 1
                r2 = r1
            End If
        ElseIf t.Style = CESEnum_TabStyle.KeepTop Then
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

        Dim sheetId As Integer = f.sheetId - 1
        Dim arrSheet As ArrayList = moArrV(sheetId)
        Dim arrRow As ArrayList, h As Hashtable

        Dim isLock As Integer = IIf(canEdit, 0, 1)
        For i As Integer = r1 To r2
            arrRow = arrSheet(i)
            For j As Integer = c1 To c2
                h = arrRow(j)
                ' The cell keeps its current value (`h("v")`). Only the dropdown name and an
                ' editable flag (1 or 0) are added.
                ProcOneCell_(h, h("v"), f, CallOnOpenCase, sheetId, i, j, False, True, nameOnSheet, IIf(canEdit, 1, 0), False, False)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Deletes the rows of the table's local database table that belong to the current `kk` and
    ''' have `mark` = 1.
    ''' </summary>
    Friend Sub Rule_delMarkedInLocalDB(ByRef t As xlTable)
        Dim pa(1) As CESType_dbCol
        DBPub.SetDbCol(pa(1), thisBook.kk, "kk", CESEnum_DataType.dt_Int, False, "=", False, False)
        Dim sql As String
        sql = "delete from " + t.LocalName + " where kk=? and mark=1 "
        m_oDba.ExecSql(sql, pa, Nothing, False, 1)
    End Sub

    ''' <summary>
    ''' Builds a range starting at offset `startRn` from the field's first cell and spanning `RnNum`
    ''' cells. In KeepLeft this runs along rows and keeps the field's columns; in KeepTop it runs
    ''' along columns and keeps the field's rows. For example, `r1` = 10, `startRn` = 3 and `RnNum`
    ''' = 5 give rows 12 to 16. With the default `CnNum` of 0, `c2` ends up one less than `c1`.
    ''' </summary>
    Private Function GetXlRngOnFld_(ByRef f As xlField, ByVal style As CESEnum_TabStyle, Optional ByVal RnNum As Integer = 0, Optional ByVal startRn As Integer = 1, Optional ByVal CnNum As Integer = 0, Optional ByVal startCn As Integer = 1) As xlRng
        Dim r1 As Integer, r2 As Integer, c1 As Integer, c2 As Integer
        Dim xlRng As New xlRng
        If style = CESEnum_TabStyle.KeepLeft Then
            r1 = f.rng.r1 + startRn - 1
            r2 = r1 + RnNum - 1
            c1 = f.rng.c1
            c2 = f.rng.c2
        ElseIf style = CESEnum_TabStyle.KeepTop Then
            c1 = f.rng.c1 + startRn - 1
            c2 = c1 + RnNum - 1
            r1 = f.rng.r1
            r2 = f.rng.r2
        Else
            r1 = f.rng.r1 + startRn - 1
            r2 = r1 + RnNum - 1
            c1 = f.rng.c1 + startCn - 1
            c2 = c1 + CnNum - 1
        End If
        xlRng.setRng(r1, c1, r2, c2, f.sheetId)
        Return xlRng
    End Function
    ''' <summary>
    ''' Marks hidden rows and columns and writes column widths into the cell store. It does not set
    ''' row heights. The sheet index comes from the 1-based attribute "i".
    ''' </summary>
    Private Sub setRowsHeight(ByVal sNode As Xml.XmlElement)
        Debug.Assert(sNode.GetElementsByTagName("standard").Count > 0)
        Dim eStd As Xml.XmlElement
        eStd = sNode.GetElementsByTagName("standard").Item(0)

        Dim sheetId As Integer, sRow As Integer, row As Integer, col As Integer
        Dim c1 As Integer, c2 As Integer
        Dim h As Hashtable
        Dim arrSheet As ArrayList
        Dim child As Xml.XmlElement
        sheetId = CInt(sNode.GetAttribute("i") - 1)

        '隐藏行列的情况150：全行隐藏
        Dim eh As Xml.XmlElement
        ' The filter `@height='0'` compares strings, so only a literal "0" counts as hidden here.
        ' Only the first matching element is read.
        eh = sNode.SelectSingleNode("att/rows/rowheight[@height='0']")
        If Not eh Is Nothing Then
            Dim r1 As Integer, r2 As Integer

            For Each child In eh.ChildNodes
                r1 = CInt(child.GetAttribute("r1"))
                r2 = CInt(child.GetAttribute("r2"))
                For row = r1 To r2
                    ' Row-level properties are stored on the cell in column 0 of that row.
                    h = moArrV(sheetId)(row)(0) '行信息就一个row.  
                    appendProp(h, "s", -4)
                Next
            Next
        End If

        eh = sNode.SelectSingleNode("att/cols/colwidth[@width='0']")
        If Not eh Is Nothing Then
            For Each child In eh.ChildNodes
                c1 = CInt(child.GetAttribute("c1"))
                c2 = CInt(child.GetAttribute("c2"))
                ' A hidden column is marked in every row of the sheet. Its zero width is written
                ' only to the row-0 cell.
                For sRow = 0 To moSheetInfo(sheetId).item("rows") - 1
                    For col = c1 To c2
                        h = moArrV(sheetId)(sRow)(col)
                        If sRow = 0 Then
                            appendProp(h, "width", "0pt")
                        End If
                        appendProp(h, "s", -4)
                    Next
                Next
            Next
        End If


        'write social column width 
        Dim nds As Xml.XmlNodeList
        ' The filter `@width>0` compares numbers. A width such as "12.5" is written as "12.5pt" to
        ' the row-0 cell of each column in the range.
        nds = sNode.SelectNodes("att/cols/colwidth[@width>0]")
        Dim n As Xml.XmlElement
        For Each n In nds
            For Each child In n.ChildNodes
                c1 = CInt(child.GetAttribute("c1"))
                c2 = CInt(child.GetAttribute("c2"))
                For col = c1 To c2
                    h = moArrV(sheetId)(0)(col)
                    appendProp(h, "width", CStr(CDbl(n.GetAttribute("width")) + 0.000) & "pt")
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Adds this sheet's entries to the row lists, in three parts: the standard height converted to
    ''' pixels, a set of hidden rows, and a map from row to pixel height for rows with a
    ''' non-standard height. The two tables are added to the lists before being filled.
    ''' `Hashtable.Add` throws if the same row appears twice, for example in overlapping ranges.
    ''' </summary>
    Private Sub GetRowsHeightInfo(ByVal sNode As Xml.XmlElement)
        Dim childs As Xml.XmlNodeList
        Dim child As Xml.XmlElement
        Dim row As Integer
        Dim hash As New Hashtable, hash2 As New Hashtable

        m_oRowsNotstd.Add(hash)
        m_oRowsHidden.Add(hash2)

        Debug.Assert(sNode.GetElementsByTagName("standard").Count > 0)
        Dim eStd As Xml.XmlElement
        eStd = sNode.GetElementsByTagName("standard").Item(0)
        m_oRowsStd.Add(Pt2Px(CSng(eStd.GetAttribute("height"))))

        Dim r1 As Integer, r2 As Integer
        child = sNode.SelectSingleNode("att/rows/rowheight[@height='0']")
        If Not child Is Nothing Then
            Dim n As Xml.XmlElement
            For Each n In child.ChildNodes
                r1 = CInt(n.GetAttribute("r1"))
                r2 = CInt(n.GetAttribute("r2"))
                For row = r1 To r2
                    hash2.Add(row, CType(0, Object))
                Next
            Next
        End If

        childs = sNode.SelectNodes("att/rows/rowheight[@height>0]")
        For Each child In childs
            For Each n As Xml.XmlElement In child.ChildNodes
                r1 = CInt(n.GetAttribute("r1"))
                r2 = CInt(n.GetAttribute("r2"))
                For row = r1 To r2
                    ' The height comes from the parent `rowheight` element, and every row in its
                    ' child ranges shares it.
                    hash.Add(row, Pt2Px(CDbl(child.GetAttribute("height"))))
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Adds the set of hidden columns for one sheet to `m_oColsHidden`. Only the first width-0
    ''' element is read, and a column listed twice makes `Hashtable.Add` throw.
    ''' </summary>
    Private Sub GetColsWidthInfo(ByVal sNode As Xml.XmlElement)
        Dim col As Integer
        Dim hash As New Hashtable
        m_oColsHidden.Add(hash)
        Dim c1 As Integer, c2 As Integer
        Dim child As Xml.XmlElement, n As Xml.XmlElement
        child = sNode.SelectSingleNode("att/cols/colwidth[@width='0']")
        If Not child Is Nothing Then
            For Each n In child.ChildNodes
                c1 = CInt(n.GetAttribute("c1"))
                c2 = CInt(n.GetAttribute("c2"))
                For col = c1 To c2
                    hash.Add(col, CType(0, Object))
                Next
            Next
        End If
    End Sub
End Class
