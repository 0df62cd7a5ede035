' Builds and fills a per-sheet grid of cell hashtables (moArrV) from the workbook XML layout and
' the case's database rows. Clear sizes each sheet's grid from moSheetInfo, and GetMaxRowCol works
' out sheet extents from the sheet, table, formula and picture nodes. Update sets row heights,
' processes cells, clears the case's waiting flag and then loads data, either for the changed
' fields of a new book or for every table of an existing one, before running formulas and data
' validation. showData_n_ fetches records through showData_getRs, grows or shrinks the template to
' fit them, unmerges fields, writes each value through ProcOneCell_ and merges the fields again.
Option Strict Off
Option Explicit On
Imports System.Xml

Imports Microsoft.VisualBasic
Imports ESCommon
Imports ESCore11
Partial Public Class BaseBook
    ''''<summary>
    ''''  通过获取fc节点中最大行列号确定最大行列号
    ''''  2005-9-26
    ''''</summary>
    ''''<remarks>
    ''''</remarks>
    Private Sub GetMaxRowCol(ByVal shNode As XmlElement, ByVal no As Integer, ByRef rn As Integer, ByRef cn As Integer)
        Dim fcNode As System.Xml.XmlElement
        Dim tNode As System.Xml.XmlElement
        Dim picsNode As System.Xml.XmlElement
        ' The last used column is the first column plus the count minus one; for example c1=2 and
        ' cn=5 give column 6. Rows are worked out the same way.
        cn = CLng((shNode.GetAttribute("c1"))) + CLng((shNode.GetAttribute("cn"))) - 1
        rn = CLng((shNode.GetAttribute("r1"))) + CLng((shNode.GetAttribute("rn"))) - 1
        ' An empty sheet (rn or cn of zero) returns at once with the zero value, so the table,
        ' formula and picture extents below are not consulted.
        If ((rn = 0 Or cn = 0)) Then
            Return
        End If
        ' One extra row and column are added beyond the last used ones, so r1=1, rn=10 becomes 11;
        ' Math.Max keeps the result from going negative.
        rn = Math.Max(rn + 1, 0)
        cn = Math.Max(cn + 1, 0)

        ''首先考虑tNode的r2,c2得到的行列号,2008-10-10
        tNode = Me.moTsNode.SelectSingleNode("t[@sh='" & no & "' and not(@r2 < preceding-sibling::t[@sh='" & no & "']/@r2) and not(@r2 < following-sibling::t[@sh='" & no & "']/@r2)]")
        If (Not tNode Is Nothing) Then
            rn = Math.Max(rn, CLng((tNode.GetAttribute("r2"))))
        End If
        tNode = Me.moTsNode.SelectSingleNode("t[@sh='" & no & "' and not(@c2 < preceding-sibling::t[@sh='" & no & "']/@c2) and not(@c2 < following-sibling::t[@sh='" & no & "']/@c2)]")
        If (Not tNode Is Nothing) Then
            cn = Math.Max(cn, CLng((tNode.GetAttribute("c2"))))
        End If

        ''再考虑fc节点的r2,c2等得到的行列号
        fcNode = Me.moFcsAllRoot
        If Not fcNode Is Nothing Then
            '' 函数改成最大行列号
            tNode = fcNode.SelectSingleNode(".//pc[@sh='" & no & "' and @r2>0 and not(@r2 < preceding::pc[@sh='" & no & "' and @r2>0]/@r2) and not (@r2 <following::pc[@sh='" & no & "' and @r2>0]/@r2)]")
            If (Not tNode Is Nothing) Then
                rn = Math.Max(rn, CLng((tNode.GetAttribute("r2"))))
            End If
            tNode = fcNode.SelectSingleNode(".//pc[@sh='" & no & "' and @c2>0 and not(@c2 < preceding::pc[@sh='" & no & "' and @c2>0]/@c2) and not (@c2 <following::pc[@sh='" & no & "' and @c2>0]/@c2)]")
            If (Not tNode Is Nothing) Then
                cn = Math.Max(cn, CLng((tNode.GetAttribute("c2"))))
            End If
            '' 相对行列
            tNode = fcNode.SelectSingleNode(".//pc[@sh='" & no & "' and @r2_n>0 and not(@r2_n < preceding::pc[@sh='" & no & "' and @r2_n>0]/@r2_n) and not(@r2_n < following::pc[@sh='" & no & "' and @r2_n>0]/@r2_n)]")
            If (Not tNode Is Nothing) Then
                rn = Math.Max(rn, CLng((tNode.GetAttribute("r2_n"))))
            End If
            tNode = fcNode.SelectSingleNode(".//pc[@sh='" & no & "' and @c2_n>0 and not(@c2_n < preceding::pc[@sh='" & no & "' and @c2_n>0]/@c2_n) and not(@c2_n < following::pc[@sh='" & no & "' and @c2_n>0]/@c2_n)]")
            If (Not tNode Is Nothing) Then
                cn = Math.Max(cn, CLng((tNode.GetAttribute("c2_n"))))
            End If
        End If

        picsNode = moTpRoot.SelectSingleNode("WebContent/pics")
        If Not picsNode Is Nothing Then
            ' The ancestor::pics test keeps the comparison to nodes inside a pics element, since
            ' preceding:: and following:: would otherwise reach the whole template document.
            tNode = picsNode.SelectSingleNode(".//*[@sh='" & no & "' and @r2>0 and not(@r2 < preceding::*[ancestor::pics and @sh='" & no & "' and @r2>0]/@r2) and not (@r2 <following::*[ancestor::pics and @sh='" & no & "' and @r2>0]/@r2)]")
            If (Not tNode Is Nothing) Then
                rn = Math.Max(rn, CLng((tNode.GetAttribute("r2"))))
            End If
            tNode = picsNode.SelectSingleNode(".//*[@sh='" & no & "' and @c2>0 and not(@c2 < preceding::*[ancestor::pics and @sh='" & no & "' and @c2>0]/@c2) and not (@c2 <following::*[ancestor::pics and @sh='" & no & "' and @c2>0]/@c2)]")
            If (Not tNode Is Nothing) Then
                cn = Math.Max(cn, CLng((tNode.GetAttribute("c2"))))
            End If
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds moArrV from nothing, one list per sheet, each holding (rows+1) rows of (cols+1)
    ''' cell hashtables because both loops include their upper bound. For example, rows=3 and cols=2
    ''' give 4 rows of 3 cells. Row 0 and column 0 are the header band.
    ''' </summary>
    Private Sub Clear()
        Dim arrRow As ArrayList
        Dim arrSheet As ArrayList
        Dim isHide As Boolean
        Dim i As Integer, j As Integer
        Dim HashV As Hashtable
        Dim hsCell As Hashtable
        Try
            Me.moArrV.Clear()
            Dim r As Integer
            For r = 0 To Me.moSheetInfo.Count - 1
                arrSheet = New ArrayList
                Me.moArrV.Add(arrSheet)
                HashV = Me.moSheetInfo.Item(r)
                isHide = HashV("isHide")
                For i = 0 To HashV("rows")
                    arrRow = New ArrayList
                    arrSheet.Add(arrRow)
                    For j = 0 To HashV("cols")
                        hsCell = New Hashtable
                        hsCell("v") = ""
                        arrRow.Add(hsCell)
                        ' The corner cell is either collapsed to zero width and styled xlHidden
                        ' when headers are off, or given the standard header width.
                        If i = 0 And j = 0 Then
                            If Not HashV("DisplayHeader") Then
                                appendProp(hsCell, "txt", "")
                                appendProp(hsCell, "width", "0pt")
                                appendProp(hsCell, "css", "xlHidden")
                            Else
                                appendProp(hsCell, "width", cstHeaderWidth)
                            End If
                        ElseIf i = 0 Then
                            ' Row 0 holds the column labels from ColCombiner and the sheet's
                            ' column width, and column 0 holds the row number as text.
                            appendProp(hsCell, "txt", ColCombiner(j))
                            appendProp(hsCell, "width", HashV("ColWidth"))
                        ElseIf j = 0 Then
                            appendProp(hsCell, "txt", i.ToString)
                        End If
                        ' On a hidden sheet every cell, headers included, gets the DisplayNone
                        ' style.
                        If isHide = True Then
                            appendProp(hsCell, "s", editStyle.DisplayNone)
                        End If
                    Next j
                Next i
            Next r
        Catch e As System.Xml.XmlException
            Throw (e)
        End Try

    End Sub

    ''' <summary>
    ''' 对于隐藏的工作表，需要记录隐藏的行列号
    ''' 2006-9-22
    ''' </summary>
    Private Sub GetRowsColsInfo()
        ' Row and column size information is only gathered for a visible book. The four
        ' collections are emptied first so that each call rebuilds them.
        If thisBook.Visible = False Then Exit Sub
        Dim shNode As XmlElement
        m_oRowsHidden.Clear()
        m_oRowsNotstd.Clear()
        m_oRowsStd.Clear()
        m_oColsHidden.Clear()

        For Each shNode In moBkRoot.ChildNodes
            GetRowsHeightInfo(shNode)
            GetColsWidthInfo(shNode)
        Next
    End Sub
    ''' <summary>
    ''' 更新每个表格
    ''' </summary>
    Private Sub Update(ByVal ChangedFlds As String)
        Dim shNode As XmlElement
        If thisBook.Visible Then
            For Each shNode In moBkRoot.ChildNodes
                setRowsHeight(shNode)
            Next
        End If
        If thisBook.Visible Then ProcCellInTab_()
        ProcCellInCs_()

        If Not thisBook.IsReadOnly Then
            Dim sqlCase As String
            Dim arrCase() As CESType_dbCol
            ' Resets the waiting flag of this case in case_dd unless the book is read-only. The
            ' parameter array is filled from index 1, the same as whereItems in showData_getRs.
            sqlCase = "update case_dd set waiting=0 where kk=? and waiting=1"
            ReDim arrCase(1)
            Me.DBPub.SetDbCol(arrCase(1), thisBook.kk, "kk", CESEnum_DataType.DB_string, False, "=", False, False)
            Me.m_oDba.ExecSql(sqlCase, arrCase, Nothing, False, 1)
        End If

        ' A new book loads only the listed fields and loads nothing when ChangedFlds is empty. An
        ' existing book reloads every table.
        If thisBook.IsNew AndAlso ChangedFlds.Length > 0 Then
            showDataOnFlds(ChangedFlds, False, False)
        ElseIf Not thisBook.IsNew Then
            showDataOnOpenCase_(True)
        End If
        calFomulasOnPageLoad(False)
        If thisBook.Visible Then
            ''处理DataValidation
            ProcCellDataValidation(Me.moDvsAllRoot)
        End If

    End Sub
    Private Function calAllFormulas_() As Boolean
        calAllFormulas_ = thisBookIsNewOrTransWi_()
    End Function
    ''' <summary>
    ''' True for a new book, or for an existing one with a non-empty WiId, a non-zero isFirst and
    ''' IsNewWi set. Or and And evaluate every operand.
    ''' </summary>
    Private Function thisBookIsNewOrTransWi_() As Boolean
        ''2011-08-18,当一个已有的工作被转平台后的打开时也执行所有公式.以让相关公式运行起来.
        thisBookIsNewOrTransWi_ = thisBook.IsNew Or ((thisBook.WiId <> "" And thisBook.isFirst <> 0) And thisBook.IsNewWi)
    End Function

    Friend Sub showDataOnFlds(ByVal flds As String, Optional ByVal CallByOpenCase As Boolean = True _
            , Optional ByVal withmark As Boolean = False)
        ''flds 为 ts:fldName;ts:fldName
        Dim arrFlds() As String
        Dim i As Integer
        Dim tStyle As CESEnum_TabStyle
        Dim oTab As xlTable
        Dim fldName As String
        ' Every entry must contain a colon; an entry without one makes Split(...)(1) throw, so an
        ' empty flds string is not accepted here.
        arrFlds = Split(flds, ";")
        For i = 0 To UBound(arrFlds)
            oTab = m_oTabs.item(Split(arrFlds(i), ":")(0))
            fldName = Split(arrFlds(i), ":")(1)
            tStyle = oTab.Style
            ' Record-style tables always go to showData_1_. With withmark the other tables go to
            ' the mark-filtered match loader, and otherwise sequence and row tables use
            ' showData_n_.
            If tStyle = CESEnum_TabStyle.ESS_DataRecord Then
                showData_1_(oTab, CallByOpenCase, fldName, "", "")
            ElseIf withmark Then
                showData_match(oTab, CallByOpenCase, fldName, True, "", "", False)
            Else
                If (tStyle = CESEnum_TabStyle.ESS_Sequence Or tStyle = CESEnum_TabStyle.ESS_DataInRows) Then
                    showData_n_(oTab, CallByOpenCase, fldName, "", 1, "", 0, "", False)
                Else
                    showData_match(oTab, CallByOpenCase, fldName, False, "", "", False)
                End If

            End If
        Next
    End Sub

    Public Sub showDataOnOpenCase_(Optional ByVal CallOnOpenCase As Boolean = False)
        Dim i As Integer
        Dim oTab As xlTable

        ' Rows and columns are inserted for the case before any table is filled, so the ranges
        ' used by the loaders below take them into account.
        InsRCOnOpenCase_()

        ''退化到9练习时 m_oTabs.Count-->0.
        For i = 1 To m_oTabs.Count
            oTab = m_oTabs.item(i)
            If oTab.Style = CESEnum_TabStyle.ESS_DataRecord Then
                showData_1_(oTab, CallOnOpenCase, "", "", "")
            ElseIf oTab.Style <> CESEnum_TabStyle.ESS_Item Then
                showData_n_(oTab, CallOnOpenCase, "", "", 1, "", 0, "", False)
            Else
                showData_match(oTab, CallOnOpenCase, "", False, "", "", False)
            End If
        Next

    End Sub
    Private Function showData_getRs(ByRef t As xlTable, Optional ByVal flds As String = "", Optional ByVal withmark As Boolean = False _
            , Optional ByVal getRn As Boolean = False _
            , Optional ByRef minCn As Integer = 0, Optional ByRef maxCn As Integer = 0, Optional ByVal orderBy As String = "") As ESCommon.IRecordset
        Dim FldNum As Integer
        Dim xlFlds As String
        Dim sqlBase As String
        Dim rs As ESCommon.IRecordset
        Dim sqlCn As String
        Dim rsCn As ESCommon.IRecordset
        Dim whereItems(1) As ESCommon.CESType_dbCol
        ' Rows are always filtered by the book's kk, and mark=1 is added as a second parameter
        ' when withmark is set.
        DBPub.SetDbCol(whereItems(1), thisBook.kk, "kk", CESEnum_DataType.DB_string, False, "=", False, False)
        If withmark Then
            ReDim Preserve whereItems(2)
            DBPub.SetDbCol(whereItems(2), 1, "mark", CESEnum_DataType.DB_int, False, "=", False, False)
        End If
        FldNum = t.fieldNum
        If Len(flds) = 0 Then
            xlFlds = t.fldsList
        Else
            xlFlds = flds
        End If
        ' Item tables are ordered by rn and cn and the others by rn only. A non-empty orderBy
        ' replaces this ordering, and getRn puts the position columns in front of the field list.
        If Not t.Style = ESCore11.CESEnum_TabStyle.ESS_Item Then
            If getRn Then xlFlds = "rn," & xlFlds
            sqlBase = "rn"
        Else
            If getRn Then xlFlds = "rn,cn," & xlFlds
            sqlBase = "rn,cn"
        End If
        If Len(orderBy) > 0 Then
            sqlBase = orderBy
        End If
        rs = m_oDba.SelectTable(t.LocalName, xlFlds, whereItems, sqlBase, "", "", 0, 0, False)
        ''获取最大列号，将maxCn值赋值之 2007-07-13
        If getRn And (t.Style = CESEnum_TabStyle.ESS_Item) And Not rs.EOF Then
            sqlCn = "select min(cn) as c1,max(cn) as c2 from " & t.LocalName & " where kk=? "
            If withmark Then
                sqlCn = sqlCn & " and mark=? "
            End If
            rsCn = m_oDba.ExecQuery(sqlCn, whereItems, "", 0, 0, False)
            If Not rsCn.EOF Then
                minCn = rsCn.Fields(0, 0)
                maxCn = rsCn.Fields(1, 0)
            End If
        End If
        showData_getRs = rs
    End Function
    ''不对格式进行处理
    ''因此要求格式统一处理.
    ''针对None tab.....
    ''startRn:开始的行.
    ''recordNum:实际的记录数.----在处理行格式化时用得到
    Friend Sub showData_n_(ByVal t As xlTable, Optional ByVal CallOnOpenCase As Boolean = False _
        , Optional ByVal flds As String = "", Optional ByVal formulaFlds As String = "" _
        , Optional ByRef startRn As Integer = 1, Optional ByVal lockFlds As String = "", Optional ByRef recordNum As Integer = 0 _
        , Optional ByVal orderBy As String = "", Optional ByVal delBlankRows As Boolean = False)


        Dim arrRecs As ArrayList
        Dim arrRecsCell As ArrayList
        Dim rs As ESCommon.IRecordset
        Dim cRs As zenvoRia.cRecordset
        Dim vRows As System.Array
        Dim vCell As String
        Dim fieldCount As Integer
        Dim r As Integer, c As Integer
        Dim ii As Integer
        Dim fldName As String
        Dim fld As xlField
        Dim fldBaseType As CESEnum_BaseType
        Dim HashV As Hashtable
        Dim sheetIndex As Integer
        Dim rngSet As xlRng
        Dim isLockFld As Boolean
        Dim xlRecnum As Integer
        Dim formulaRecnum As Integer
        Dim isMerge As Boolean
        Dim mR1 As Integer, mC1 As Integer, mr2 As Integer, mc2 As Integer
        Dim tStyle As CESEnum_TabStyle
        Dim oInsTab As System.Xml.XmlElement
        Dim maxCn As Integer = 0, minCn As Integer = 0
        ' getRn is passed as False, so minCn and maxCn stay 0. The records fill the table from
        ' startRn, and startRn is moved past them when rows were found.
        rs = Me.showData_getRs(t, flds, False, False, minCn, maxCn, orderBy)

        moDebug.Append("showData_getRs", True, True)
        If Not rs.EOF Then
            ''用于下面能插入必要的行，得到相应的数据行数
            recordNum = rs.RowCount
            fieldCount = rs.FieldCount
            tStyle = t.Style

            ' Merged fields are unmerged before writing so that each record cell can be addressed;
            ' isMerge records that they must be merged again at the end.
            If Me.thisBook.Visible Then
                '' ''根据记录集，进行合并
                For ii = 0 To fieldCount - 1
                    fldName = rs.FieldName(ii)
                    fld = t.item(fldName)
                    If Not fld Is Nothing Then
                        If fld.isMerge Then
                            rngSet = fld.rng
                            xl_UnMerge(rngSet, tStyle)
                            isMerge = True
                        End If
                    End If
                Next
            End If
            '' ''对插入行进行常规处理
            '' ''验证无误，能完成模板不匹配的处理
            xlRecnum = t.RecNum
            ' For example, startRn=1 and 5 records give a last data row of 5. With a template
            ' RecNum of 3 the form is expanded by 2.
            formulaRecnum = startRn + recordNum - 1 ''有数据的最后行号
            Dim fromCr As Integer
            If (formulaRecnum - xlRecnum) > 0 Then
                ''把trans节点插入把模板能够存放下这些纪录的行
                ''2007-08-28
                fromCr = IIf(tStyle = CESEnum_TabStyle.ESS_DataInRows, t.rng.r2, t.rng.c2)
                If startRn < xlRecnum And xlRecnum > 2 Then
                    fromCr = fromCr - 1
                End If
                ' The table's t node, matched on its i attribute, is handed to expandForm so the
                ' inserted rows or columns are recorded there.
                oInsTab = Me.moTsNode.SelectSingleNode("t[@i='" & t.tabId & "']")
                expandForm(IIf(tStyle = CESEnum_TabStyle.ESS_DataInRows, "r", "c") _
                    , (formulaRecnum - xlRecnum), fromCr, oInsTab, True, False)
            Else
                ' Surplus template records are only removed when delBlankRows is set. For example,
                ' RecNum 5, 3 records from startRn 1 and r2=10 delete 2 rows starting at 10-2+1=9.
                If delBlankRows And ((formulaRecnum - xlRecnum) < 0) Then
                    delRC((IIf(tStyle = CESEnum_TabStyle.ESS_DataInRows, "r", "c")), (formulaRecnum - xlRecnum) * -1, IIf(t.Style = CESEnum_TabStyle.ESS_DataInRows, t(1).rng.r2, t(1).rng.c2) + (formulaRecnum - xlRecnum) + 1, t(1), 0, 0, 0)
                End If
            End If
            ''上面代码完成后进行数据的填充
            ''全部取出来
            isLockFld = False
            ' The recordset is cast to RS_Local to reach its underlying cRecordset for a bulk
            ' GetRows, so another recordset type would fail this cast.
            cRs = CType(rs, ESCommon.RS_Local).Instance()

            moDebug.Append("cRs.GetRows", False, True)
            ' vRows is indexed as (field, record), which matches vRows(ii, formulaRecnum) below.
            vRows = cRs.GetRows(-1, 0, Nothing, False)
            moDebug.Append("cRs.GetRows", True, True)

            ' SheetId counts from 1 while moArrV counts from 0.
            sheetIndex = t.SheetId - 1
            arrRecs = moArrV(sheetIndex)

            '' ''将数据赋值到相应的单元格中

            For ii = 0 To fieldCount - 1
                fldName = rs.FieldName(ii)
                fld = t.item(fldName)
                ' Columns returned by the query that have no matching field in the table are
                ' skipped.
                If fld Is Nothing Then
                    ''.... 一般是前台操作删除某列，后台没有删除所致
                Else
                    fldBaseType = fld.BaseType
                    If Len(lockFlds) > 0 Then
                        ' lockFlds is a comma-separated list of field names whose cells are
                        ' written locked.
                        isLockFld = inc.pubfunc.f_itemExists(fldName, lockFlds, ",")
                    Else
                        isLockFld = False
                    End If
                    ''获取r,c循环开始和结束值.即获取整行或者整列数据值
                    ''2007-06-24
                    rngSet = GetXlRngOnFld_(fld, tStyle, recordNum, startRn, 0, 1)
                    ' formulaRecnum is reused here as the record index. It starts at -1 so that
                    ' the first increment reads record 0.
                    formulaRecnum = -1
                    rngSet.getRngInfo(mR1, mC1, mr2, mc2, -1)
                    If t.Style = CESEnum_TabStyle.ESS_DataInRows Then
                        '' r循环
                        c = mC1
                        For r = mR1 To mr2
                            arrRecsCell = arrRecs(r)
                            formulaRecnum = formulaRecnum + 1
                            vCell = vRows(ii, formulaRecnum)
                            ''根据数据插入并更新相应的单元格信息
                            ''从第二行开始放数据，针对transfer 0
                            HashV = arrRecsCell(c)
                            ' Cells whose hashtable has an mr or mc key are not written. The
                            ' record index still advances, so that record's value is not shown.
                            If Not HashV.ContainsKey("mr") AndAlso Not HashV.ContainsKey("mc") Then
                                ProcOneCell_(HashV, vCell, fld, CallOnOpenCase, sheetIndex, r, c, isLockFld, False, "", 0, False, False)
                            End If
                        Next r
                    Else

                        ' In column layout every record of the field lies on the single row mR1,
                        ' one column per record.
                        r = mR1
                        arrRecsCell = arrRecs(r)
                        '' c循环
                        For c = mC1 To mc2
                            formulaRecnum = formulaRecnum + 1
                            vCell = vRows(ii, formulaRecnum)
                            ''根据数据插入并更新相应的单元格信息
                            ''从第二行开始放数据，针对transfer 0
                            HashV = arrRecsCell(c)
                            If Not HashV.ContainsKey("mr") AndAlso Not HashV.ContainsKey("mc") Then
                                ProcOneCell_(HashV, vCell, fld, CallOnOpenCase, sheetIndex, r, c, isLockFld, False, "", 0, False, False)
                            End If
                        Next c
                    End If
                End If
            Next

            ''在各种操作之后，对于合并先前已有的合并单元格.
            ''表现为：先前已有的合并单元格中有数据，此时不显示数据
            ''因样式原因进行处理，处理后先前合并会变成两个
            ''此时需要重新置为合并单元格.
            If Me.thisBook.Visible Then
                ' Merging is only restored when something was unmerged above, and for the same
                ' fields.
                If isMerge Then
                    For ii = 0 To fieldCount - 1
                        fldName = rs.FieldName(ii)
                        fld = t.item(fldName)
                        If Not fld Is Nothing Then
                            If fld.isMerge Then
                                rngSet = fld.rng
                                Call xl_setMerge(rngSet, tStyle)

                            End If
                        End If
                    Next
                End If
            End If
            ''2008-05-27，解决B类插入X行后增加X，即startRn应增加X
            startRn = startRn + recordNum
        End If
        ' When no rows were returned, recordNum and startRn are left as the caller passed them.
        rs = Nothing
        moDebug.Append("showData_n_6", True, True)

    End Sub

End Class
