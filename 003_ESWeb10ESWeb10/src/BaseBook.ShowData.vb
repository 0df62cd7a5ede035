' Builds a per-sheet grid of cell hashtables in moArrV, keeps sheet extents and row/column
' information current, and fills the grid from database rows of each table in m_oTabs. Clear must
' run before any code indexes moArrV, because it rebuilds one ArrayList per sheet sized from
' moSheetInfo, with row 0 and column 0 kept for headers. Update drives a refresh in a fixed order:
' row heights, cell processing, the waiting flag, data loading, formulas, and then data
' validation. Data loading sends each table by style to showData_1_, showData_n_ or
' showData_match. showData_n_ reads rows through showData_getRs, grows or shrinks the table
' region, and writes each value through ProcOneCell_.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports ESCal10
Imports ESCommon
Imports ESCore11
Imports ESWeb10.ESWeb10.inc
Imports ESWCom10
Imports zenvoRia

Partial Public Class BaseBook

#Region "through"

    ''' <summary>
    ''' Returns in rn/cn the last used row and column of sheet no. It starts from the sheet node's
    ''' r1+rn-1 and c1+cn-1, adds one, then widens to the largest r2/c2 found in moTsNode tables,
    ''' formula pc nodes and pics elements. Example: r1=1, rn=10 gives 10, then 11; a table with
    ''' r2=15 raises rn to 15.
    ''' </summary>
    Private Sub GetMaxRowCol(ByVal shNode As XmlElement, ByVal no As Integer, ByRef rn As Integer, ByRef cn As Integer)
        'p 获取Sheet的行，列的最大值（最大只用一行一列的区域的r2,c2 替换）
        Dim tmpNode As XmlElement, rowNode As XmlElement, colNode As XmlElement
        cn = CLng(shNode.GetAttribute("c1")) + CLng(shNode.GetAttribute("cn")) - 1
        rn = CLng(shNode.GetAttribute("r1")) + CLng(shNode.GetAttribute("rn")) - 1
        ' A sheet whose computed last row or column is 0 (for example r1=1, rn=0) returns at once,
        ' and none of the widening below is applied.
        If rn = 0 Or cn = 0 Then Exit Sub

        rn = Math.Max(rn + 1, 0)
        cn = Math.Max(cn + 1, 0)

        ' In XPath, a comparison with a node-set is true if any node satisfies it, so "not less
        ' than any same-sheet sibling" selects the t element with the largest r2. On ties the
        ' first such element is returned, and its value is the same.
        rowNode = moTsNode.SelectSingleNode("t[@sh='" & no & "' and not(@r2 < preceding-sibling::t[@sh='" & no & "']/@r2) and not(@r2 < following-sibling::t[@sh='" & no & "']/@r2)]")
        If Not rowNode Is Nothing Then
            rn = Math.Max(rn, CLng(rowNode.GetAttribute("r2")))
        End If
        colNode = moTsNode.SelectSingleNode("t[@sh='" & no & "' and not(@c2 < preceding-sibling::t[@sh='" & no & "']/@c2) and not(@c2 < following-sibling::t[@sh='" & no & "']/@c2)]")
        If Not colNode Is Nothing Then
            cn = Math.Max(cn, CLng(colNode.GetAttribute("c2")))
        End If

        Dim fcsNode As XmlElement = moFcsAllRoot
        If Not fcsNode Is Nothing Then
            ' The @r2>0 filter keeps zero or missing r2 values out of both the candidate and the
            ' comparison set. The r2_n and c2_n queries below apply the same maximum search to
            ' those attributes.
            tmpNode = fcsNode.SelectSingleNode(".//pc[@sh='" & no & "' and @r2>0 and not(@r2 < preceding::pc[@sh='" & no & "' and @r2>0]/@r2) and not (@r2 <following::pc[@sh='" & no & "' and @r2>0]/@r2)]")
            If Not tmpNode Is Nothing Then rn = Math.Max(rn, CLng(tmpNode.GetAttribute("r2")))
            tmpNode = fcsNode.SelectSingleNode(".//pc[@sh='" & no & "' and @c2>0 and not(@c2 < preceding::pc[@sh='" & no & "' and @c2>0]/@c2) and not (@c2 <following::pc[@sh='" & no & "' and @c2>0]/@c2)]")
            If Not tmpNode Is Nothing Then cn = Math.Max(cn, CLng(tmpNode.GetAttribute("c2")))
            tmpNode = fcsNode.SelectSingleNode(".//pc[@sh='" & no & "' and @r2_n>0 and not(@r2_n < preceding::pc[@sh='" & no & "' and @r2_n>0]/@r2_n) and not(@r2_n < following::pc[@sh='" & no & "' and @r2_n>0]/@r2_n)]")
            If Not tmpNode Is Nothing Then rn = Math.Max(rn, CLng(tmpNode.GetAttribute("r2_n")))
            tmpNode = fcsNode.SelectSingleNode(".//pc[@sh='" & no & "' and @c2_n>0 and not(@c2_n < preceding::pc[@sh='" & no & "' and @c2_n>0]/@c2_n) and not(@c2_n < following::pc[@sh='" & no & "' and @c2_n>0]/@c2_n)]")
            If Not tmpNode Is Nothing Then cn = Math.Max(cn, CLng(tmpNode.GetAttribute("c2_n")))
        End If
        Dim tabsNode As XmlElement
        tabsNode = moTpRoot.SelectSingleNode("WebContent/pics")
        If Not tabsNode Is Nothing Then
            'get r2
            tmpNode = tabsNode.SelectSingleNode(".//*[@sh='" & no & "' and @r2>0 and not(@r2 < preceding::*[@sh='" & no & "' and @r2>0 and ancestor::pics]/@r2) and not (@r2 <following::*[@sh='" & no & "' and @r2>0 and ancestor::pics]/@r2)]")
            If Not tmpNode Is Nothing Then rn = Math.Max(rn, CLng(tmpNode.GetAttribute("r2")))
            'get c2
            tmpNode = tabsNode.SelectSingleNode(".//*[@sh='" & no & "' and @c2>0 and not(@c2 < preceding::*[@sh='" & no & "' and @c2>0 and ancestor::pics]/@c2) and not (@c2 <following::*[@sh='" & no & "' and @c2>0 and ancestor::pics]/@c2)]")
            If Not tmpNode Is Nothing Then cn = Math.Max(cn, CLng(tmpNode.GetAttribute("c2")))
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds moArrV from scratch with (rows+1) x (cols+1) hashtables per sheet, each starting
    ''' with an empty "v". Row 0 carries column letters from ColCombiner and the sheet column width,
    ''' column 0 carries the row number, so data row r sits at index r.
    ''' </summary>
    Private Sub Clear()
        Try
            Dim i As Integer, RR As Integer, CC As Integer, colArrTmp As Hashtable
            Dim shInfo As Hashtable, isHide As Boolean
            moArrV.Clear()

            For i = 0 To moSheetInfo.Count - 1
                Dim arr As New ArrayList
                moArrV.Add(arr)
                shInfo = moSheetInfo(i)

                isHide = shInfo("isHide")
                For RR = 0 To shInfo("rows")
                    Dim colArr As New ArrayList
                    arr.Add(colArr)
                    For CC = 0 To shInfo("cols")
                        colArrTmp = New Hashtable
                        colArrTmp.Add("v", "")
                        colArr.Add(colArrTmp)
                        ' The corner cell is collapsed to 0pt with the xlHidden class when headers
                        ' are off; otherwise it gets cstHeaderWidth.
                        If RR = 0 And CC = 0 Then
                            If Not shInfo("DisplayHeader") Then
                                PubWeb.appendProp(colArrTmp, "txt", "")
                                PubWeb.appendProp(colArrTmp, "width", "0pt")
                                PubWeb.appendProp(colArrTmp, "css", "xlHidden")
                            Else
                                PubWeb.appendProp(colArrTmp, "width", cstHeaderWidth)
                            End If
                        ElseIf RR = 0 Then
                            PubWeb.appendProp(colArrTmp, "txt", PubWeb.ColCombiner(CC))
                            PubWeb.appendProp(colArrTmp, "width", shInfo("ColWidth"))
                        ElseIf CC = 0 Then
                            PubWeb.appendProp(colArrTmp, "txt", RR.ToString)
                        End If
                        ' Every cell of a hidden sheet, headers included, gets the display-none
                        ' style.
                        If isHide Then
                            PubWeb.appendProp(colArrTmp, "s", editStyle.DisplayNone)
                        End If
                    Next
                Next
            Next
        Catch ex As XmlException
            Throw ex
        End Try
    End Sub

#End Region


#Region "Rows，Cols info"
    ''' <summary>
    ''' Does nothing for an invisible book. The four collections are cleared first, so results from
    ''' an earlier call do not build up across the per-sheet gathering below.
    ''' </summary>
    Private Sub GetRowsColsInfo()

        If Not thisBook.Visible Then Exit Sub
        m_oRowsHidden.Clear()
        m_oRowsNotstd.Clear()
        m_oRowsStd.Clear()
        m_oColsHidden.Clear()
        Dim shNode As XmlElement
        For Each shNode In moBkRoot.ChildNodes
            GetRowsHeightInfo(shNode)
            GetColsWidthInfo(shNode)
        Next
    End Sub
#End Region

#Region "View"

#Region "Update"
    ''' <summary>
    ''' Order matters. Row heights and cell processing set up the grid before data is written into
    ''' it, and formulas and validation run only after the data is in place.
    ''' </summary>
    Private Sub Update(ByVal ChangedFlds As String)
        Dim shNode As XmlElement
        Dim colArr() As CESType_dbCol, sql As String

        If thisBook.Visible Then
            For Each shNode In moBkRoot.ChildNodes
                setRowsHeight(shNode)
            Next
        End If

        If thisBook.Visible Then ProcCellInTab_()
        ProcCellInCs_()

        If Not thisBook.IsReadOnly Then
            ' Resets the waiting flag for this case's kk. Only parameter slot 1 is filled, the
            ' same pattern used in showData_getRs.
            sql = "update case_dd set waiting=0 where kk=? and waiting=1"
            ReDim colArr(1)
            DBPub.SetDbCol(colArr(1), thisBook.kk, "kk")
            m_oDba.ExecSql(sql, colArr)
        End If

        ' A new book reloads only the changed fields, and does nothing when ChangedFlds is empty.
        ' An existing book reloads every table.
        If thisBook.IsNew AndAlso ChangedFlds.Length > 0 Then
            showDataOnFlds(ChangedFlds, False, False)
        ElseIf thisBook.IsNew = False Then
            showDataOnOpenCase_(True)
        End If

        calFomulasOnPageLoad(False)

        If thisBook.Visible Then
            ProcCellDataValidation(moDvsAllRoot)
        End If

    End Sub

    ''' <summary>
    ''' Returns True for a new book or a new work item. Otherwise the function ends without a Return
    ''' and yields the Boolean default, False.
    ''' </summary>
    Private Function calAllFormulas_() As Boolean
        If thisBookIsNewOrTransWi_() Then
            Return True
        End If
    End Function

    Private Function thisBookIsNewOrTransWi_() As Boolean
        ' The non-short-circuit Or/And evaluate every operand. Example: IsNew False, WiId "w",
        ' isFirst 1, IsNewWi True gives True; with isFirst 0 it gives False.
        Return thisBook.IsNew Or ((thisBook.WiId <> "" And thisBook.isFirst <> 0) And thisBook.IsNewWi)
    End Function


    ''' <summary>
    ''' show data on truely fields of table
    ''' </summary>
    ''' <param name="flds">TabId:fieldsName;...（以;分割的多个表的要显示的字段集合）</param>
    ''' <remarks></remarks>
    Friend Sub showDataOnFlds(ByVal flds As String, Optional ByVal CallByOpenCase As Boolean = True, Optional ByVal withmark As Boolean = False)
        ' Example: "3:a,b;5:c" loads fields a,b of table 3 and c of table 5. Each item must
        ' contain a colon, because Split(...)(1) on an item without one throws.
        Dim tmpA() As String, i As Integer, tFlds As String, t As xlTable

        tmpA = Split(flds, ";")
        For i = 0 To UBound(tmpA)
            t = m_oTabs.item(Split(tmpA(i), ":")(0))
            tFlds = Split(tmpA(i), ":")(1)
            ' The area style is checked before withmark, so area tables ignore the mark flag. With
            ' withmark, all other styles go to showData_match with mark True.
            If t.Style = CESEnum_TabStyle.c_Area Then
                showData_1_(t, CallByOpenCase, tFlds, "", "")

            ElseIf withmark Then
                showData_match(t, CallByOpenCase, tFlds, True, "", "", False)
            ElseIf t.Style = CESEnum_TabStyle.c_Column Or t.Style = CESEnum_TabStyle.c_Row Then
                showData_n_(t, CallByOpenCase, tFlds, "", 1, "", 0, "", False)
            Else
                showData_match(t, CallByOpenCase, tFlds, False, "", "", False)
            End If
        Next
    End Sub

    ''' <summary>
    ''' InsRCOnOpenCase_ runs before any table is loaded. Tables are indexed from 1 to Count. Unlike
    ''' showDataOnFlds, every style other than area and form goes to showData_n_ here.
    ''' </summary>
    Public Sub showDataOnOpenCase_(Optional ByVal CallOnOpenCase As Boolean = False)
        Dim tabId As Integer, t As xlTable
        InsRCOnOpenCase_()
        For tabId = 1 To m_oTabs.Count()
            t = m_oTabs.item(tabId)
            If t.Style = CESEnum_TabStyle.c_Area Then
                showData_1_(t, CallOnOpenCase, "", "", "")
            ElseIf t.Style <> CESEnum_TabStyle.c_Form Then
                showData_n_(t, CallOnOpenCase, "", "", 1, "", 0, "", False)
            Else
                showData_match(t, CallOnOpenCase, "", False, "", "", False)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Filters on kk, plus mark=1 when withmark is set. The field list defaults to t.fldsList.
    ''' Example: form table, getRn, fldsList "a,b" gives "rn,cn,a,b" ordered by "rn,cn"; other
    ''' styles get "rn,a,b" ordered by "rn". A non-empty orderBy replaces either ordering.
    ''' </summary>
    Private Function showData_getRs(ByRef t As xlTable, Optional ByVal flds As String = "", Optional ByVal withmark As Boolean = False, Optional ByVal getRn As Boolean = False, Optional ByRef minCn As Integer = 0, Optional ByRef maxCn As Integer = 0, Optional ByVal orderBy As String = "") As IRecordset
        Dim colArr() As CESType_dbCol, fn As Integer, RfldsList As String
        Dim rs As IRecordset, sql As String, sqlOrderBy As String, rs2 As IRecordset

        ReDim colArr(1)
        DBPub.SetDbCol(colArr(1), thisBook.kk, "kk")
        If withmark Then
            ReDim Preserve colArr(2)
            DBPub.SetDbCol(colArr(2), 1, "mark")
        End If
        fn = t.fieldNum

        If Len(flds) = 0 Then
            RfldsList = t.fldsList
        Else
            RfldsList = flds
        End If

        '根据表的类型确定其排序方式
        If t.Style <> CESEnum_TabStyle.c_Form Then
            If getRn Then
                RfldsList = "rn," & RfldsList
            End If
            sqlOrderBy = "rn"
        Else
            If getRn Then
                RfldsList = "rn,cn," & RfldsList
            End If
            sqlOrderBy = "rn,cn"
        End If

        If Len(orderBy) > 0 Then
            sqlOrderBy = orderBy
        End If
        rs = m_oDba.SelectTable(t.LocalName, RfldsList, colArr, sqlOrderBy)

        ' For form tables with rows, a second query returns the column span through the ByRef
        ' minCn/maxCn. It reuses colArr, so "and mark=?" lines up with slot 2. If that query is
        ' empty, the caller's values stay unchanged.
        If getRn And t.Style = CESEnum_TabStyle.c_Form And Not rs.EOF Then
            sql = "select min(cn) as c1,max(cn) as c2 from " & t.LocalName & " where kk=? "
            If withmark Then sql = sql & " and mark=? "
            rs2 = m_oDba.ExecQuery(sql, colArr)
            If rs2.EOF Then Return rs
            minCn = rs2.Fields(0)
            maxCn = rs2.Fields(1)
        End If
        Return rs
    End Function

    ''' <summary>
    ''' show data on the table when open case with specifed table name （tabName）
    ''' </summary>
    ''' <param name="t"></param>
    ''' <remarks></remarks>
    Friend Sub showData_n_(ByVal t As xlTable, Optional ByVal CallOnOpenCase As Boolean = False, _
    Optional ByVal flds As String = "", Optional ByVal formulaFlds As String = "", _
    Optional ByRef startRn As Integer = 1, Optional ByVal lockFlds As String = "", _
    Optional ByRef recordNum As Integer = 0, Optional ByVal orderBy As String = "", _
    Optional ByVal delBlankRows As Boolean = False)
        Dim needMergeCell As Boolean 'false：取消合并;true：重新合并
        Dim j As Integer, fldName As String
        Dim addRows As Integer, tmpNodeTS As XmlElement, rowIndex As Integer
        Dim rngStartCell_row As Integer, rngStartCell_col As Integer
        Dim rngEndCell_row As Integer, rngEndCell_col As Integer
        Dim colIndex As Integer, rsFieldsNum As Integer, sheetIndex As Integer
        Dim shArr As ArrayList, rowArr As ArrayList, itemValue As String, rng As xlRng
        Dim fld As xlField, isLocked As Boolean, Style As CESEnum_TabStyle
        Dim cellType As CESEnum_BaseType, hash As Hashtable
        Dim rs As IRecordset
        Dim cData As cRecordset
        Dim recN As Integer, rsFieldsName As String
        Dim isMerge As Boolean

        rs = showData_getRs(t, flds, False, False, 0, 0, orderBy)
        moDebug.Append("showData_getRs")
        ' With no rows, nothing is changed, and recordNum and startRn keep the caller's values.
        If Not rs.EOF Then
            recordNum = rs.RowCount
            rsFieldsNum = rs.FieldCount

            Style = t.Style

            ' Merged field ranges are split first so that single cells can be written.
            ' needMergeCell records that they must be merged again at the end.
            If thisBook.Visible Then
                For j = 0 To rsFieldsNum - 1
                    rsFieldsName = rs.FieldName(j)
                    fld = t(rsFieldsName)
                    If fld Is Nothing Then
                    Else
                        If fld.isMerge Then
                            rng = fld.rng
                            xl_UnMerge(rng, Style)
                            needMergeCell = True
                        End If
                    End If
                Next
            End If


            ' Example: startRn=1, 5 records, RecNum 3 gives addRows=2. Row-style tables grow
            ' downward; all other styles grow by columns.
            addRows = startRn + recordNum - 1 - t.RecNum
            If addRows > 0 Then

                ' For styles other than row, this variable holds the last column (c2), not a row.
                rngEndCell_row = IIf(Style = CESEnum_TabStyle.c_Row, t.rng.r2, t.rng.c2)
                ' When loading starts before the table's last record and the table has more than
                ' two records, the copy source moves back one.
                If startRn < t.RecNum And t.RecNum > 2 Then    '从第二行开始开始复制
                    rngEndCell_row = rngEndCell_row - 1
                End If

                tmpNodeTS = moTsNode.SelectSingleNode("t[@i='" & t.tabId & "']")
                expandForm(IIf(Style = CESEnum_TabStyle.c_Row, "r", "c"), addRows, rngEndCell_row, tmpNodeTS, True, False)
            ElseIf delBlankRows And addRows < 0 Then
                ' Removes the surplus from the end of field 1's range. Example: field 1 ends at
                ' row 10, addRows=-2, so deletion starts at 9 and removes rows 9 and 10.
                delRC(IIf(Style = CESEnum_TabStyle.c_Row, "r", "c"), addRows * -1, IIf(t.Style = CESEnum_TabStyle.c_Row, t(1).rng.r2, t(1).rng.c2) + addRows + 1, t(1), 0, 0, 0)
            End If

            isMerge = False
            ' The recordset must be an ESCommon.RS_Local, or CType throws InvalidCastException.
            ' data_ is indexed (field, record).
            cData = CType(rs, ESCommon.RS_Local).Instance()
            moDebug.Append("cRs.GetRows", False)
            Dim data_ As Array = cData.GetRows(-1, 0, Nothing, False)
            moDebug.Append("cRs.GetRows")
            ' SheetId counts from 1, while moArrV counts from 0.
            sheetIndex = t.SheetId - 1
            shArr = moArrV(sheetIndex)    'shArr 储存的是sheet 二维数组
            For j = 0 To rsFieldsNum - 1
                rsFieldsName = rs.FieldName(j)
                fld = t(rsFieldsName)
                If fld Is Nothing Then Continue For
                cellType = fld.BaseType
                ' lockFlds is a comma-separated list; a field in it is passed to ProcOneCell_ as
                ' locked.
                If Len(lockFlds) > 0 Then
                    isLocked = pubfunc.f_itemExists(rsFieldsName, lockFlds, ",")
                Else
                    isLocked = False
                End If
                rng = GetXlRngOnFld_(fld, Style, recordNum, startRn, 0, 1)

                recN = -1
                ' Fills the four ByRef bounds of the target range. recN advances once per cell, so
                ' the range must not be longer than the record count.
                rng.getRngInfo(rngStartCell_row, rngStartCell_col, rngEndCell_row, rngEndCell_col, -1)
                ' Row-style tables walk down rows at a fixed column; all other styles walk across
                ' columns on a fixed row. Cells carrying an mr or mc key are left untouched.
                If t.Style = CESEnum_TabStyle.c_Row Then
                    colIndex = rngStartCell_col
                    For rowIndex = rngStartCell_row To rngEndCell_row
                        rowArr = shArr(rowIndex)
                        recN = recN + 1
                        itemValue = data_(j, recN)
                        hash = rowArr(colIndex)
                        If hash.ContainsKey("mr") OrElse hash.ContainsKey("mc") Then
                        Else
                            ProcOneCell_(hash, itemValue, fld, CallOnOpenCase, sheetIndex, rowIndex, colIndex, isLocked, False, "", 0, False, False)
                        End If
                    Next
                Else
                    rowIndex = rngStartCell_row
                    rowArr = shArr(rowIndex)
                    For colIndex = rngStartCell_col To rngEndCell_col
                        recN = recN + 1
                        itemValue = data_(j, recN)
                        hash = rowArr(colIndex)
                        If hash.ContainsKey("mr") OrElse hash.ContainsKey("mc") Then
                        Else
                            ProcOneCell_(hash, itemValue, fld, CallOnOpenCase, sheetIndex, rowIndex, colIndex, isLocked, False, "", 0, False, False)
                        End If
                    Next
                End If
            Next

            If thisBook.Visible AndAlso needMergeCell Then
                For j = 0 To rsFieldsNum - 1
                    fldName = rs.FieldName(j)
                    fld = t(fldName)
                    If fld Is Nothing Then
                    Else
                        If fld.isMerge Then
                            rng = fld.rng
                            xl_setMerge(rng, Style)
                        End If
                    End If
                Next
            End If
            ' Advancing startRn by the records written lets a caller append the next batch after
            ' this one.
            startRn = startRn + recordNum
        End If

        rs = Nothing
        moDebug.Append("showData_n_6")
    End Sub

#End Region

#End Region

End Class
