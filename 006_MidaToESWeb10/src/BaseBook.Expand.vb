' Keeps the cell layout of expandable tables in step with their field ranges when a form is opened
' or resized. Field and table bounds are read from the XML under moTsNode. Rows or columns are
' inserted into a grid held as an ArrayList of row ArrayLists of cell Hashtables. A merge is kept
' as a head cell carrying rowSpan/colSpan, and each covered cell carries mr/mc offsets back to
' that head. Deletion trims the grid but always leaves two rows or columns of an expandable block,
' clearing them instead of removing them, and then recalculates formulas.
Imports System.Xml
Imports ESCommon
Imports ESCal10
Imports dataAnalyse
Imports ESCore11

Partial Public Class BaseBook 'part 5

#Region "Book Variables"

#End Region

#Region "表单的边界(推拉)操作"
#Region "AdjustXlDtRngFromXml"
    ''' <summary>
    ''' Copies each XML field's range and edit style onto its xlField, then sizes every expandable
    ''' table from the first of its fields to appear.
    ''' </summary>
    Private Sub AdjustXlDtRngFromXml()
        Dim noField As System.Xml.XmlNodeList, oNode As System.Xml.XmlElement
        Dim oFld As xlField, s As String = ""
        Dim oTab As xlTable
        noField = moTsNode.GetElementsByTagName("f")

        For Each oNode In noField
            oFld = m_oTabs.GetFld(CInt(oNode.GetAttribute("i")))
            oFld.rng.setRng(CInt(oNode.GetAttribute("r1")), CInt(oNode.GetAttribute("c1")), CInt(oNode.GetAttribute("r2")), CInt(oNode.GetAttribute("c2")), -1)
            oFld.EditStyle = CInt(oNode.GetAttribute("s"))
            oTab = oFld.Parent
            ' s collects the table names already sized, so later fields of the same table do not
            ' overwrite its bounds.
            If Not PubWeb.f_itemExists(oTab.LocalName, s, ",") Then
                PubWeb.f_appItemToList(oTab.LocalName, s, ",")
                If oTab.Style = CESEnum_TabStyle.TABSTYLE_INROW_EX Then
                    oTab.rng.r1 = oFld.rng.r1
                    oTab.rng.r2 = oFld.rng.r2
                    ' For example, rows 5 to 7 give RecNum 3.
                    oTab.RecNum = oTab.rng.r2 - oTab.rng.r1 + 1
                ElseIf oTab.Style = CESEnum_TabStyle.TABSTYLE_INCOL_EX Then
                    oTab.rng.c1 = oFld.rng.c1
                    oTab.rng.c2 = oFld.rng.c2
                    oTab.RecNum = oTab.rng.c2 - oTab.rng.c1 + 1
                End If
            End If
        Next
    End Sub

#End Region

#Region "开启表单时，处理1行、多息转置表的行列记录相关处理"
    Private Sub InsRCOnOpenCase_()
        Dim sPar(1) As CESType_dbCol
        Dim oRs As ESCommon.IRecordset, sSql As String, lDbRecNum As Integer, lExpandedNum As Integer
        Dim oTab As xlTable
        Dim lRCNum As Integer, lBaseRC As Integer, oTsP As System.Xml.XmlElement
        Dim Rc As Integer


        lRCNum = m_oTabs.Count()

        ' Only sPar(1) is filled; it binds the book's kk value to the single placeholder in the
        ' count query.
        DBPub.SetDbCol(sPar(1), thisBook.kk, "kk", ESCommon.CESEnum_DataType.DATATYPE_STRING, False, "=", False, False)
        For Rc = 1 To lRCNum
            oTab = m_oTabs.item(Rc)
            ' Only row- and column-expandable tables are compared with the database.
            If oTab.Style = CESEnum_TabStyle.TABSTYLE_INROW_EX Or oTab.Style = CESEnum_TabStyle.TABSTYLE_INCOL_EX Then
                sSql = "select count(*) as num from " & oTab.LocalName & " where kk=? "
                oRs = CType(m_oDba.ExecQuery(sSql, sPar, "", 0, 0, False), ESCommon.IRecordset)
                lDbRecNum = oRs.Fields(0)
                ' A positive difference is the number of database records the template has no row
                ' or column for; zero or negative means nothing is expanded.
                lExpandedNum = lDbRecNum - oTab.RecNum

                If lExpandedNum > 0 Then
                    lBaseRC = IIf(oTab.Style = CESEnum_TabStyle.TABSTYLE_INROW_EX, oTab.rng.r2, oTab.rng.c2)
                    ' The first test adds nothing, so this holds only when RecNum exceeds 2; the
                    ' base then becomes the second-to-last template row or column. For example,
                    ' rows 5 to 7 with 6 records give 3 to expand from base 6.
                    If 1 < oTab.RecNum And oTab.RecNum > 2 Then
                        lBaseRC = lBaseRC - 1
                    End If
                    ' Looks up the table's XML node by tabId so expandForm can update that table's
                    ' bounds.
                    oTsP = CType(moTsNode.SelectSingleNode("t[@i='" & oTab.tabId & "']"), XmlElement)

                    Me.expandForm(IIf(oTab.Style = CESEnum_TabStyle.TABSTYLE_INROW_EX, "r", "c"), lExpandedNum, lBaseRC, oTsP, True, True)
                End If

            End If

        Next
    End Sub

#End Region


#Region "X表推拉服务函数"

#Region "扩展行列直接子程序 1 :行；2;列"
#Region "行扩展"
    ''' <summary>
    ''' Inserts insertNum copies of row baseRC directly below it, widening any vertical merge that
    ''' crosses that row.
    ''' </summary>
    Private Sub expandArrV0_R(ByRef arrTab As ArrayList, ByVal baseRC As Integer, ByVal insertNum As Integer, Optional ByVal insertBlankRow As Boolean = True)
        Dim sC() As String
        'arrTr:复制tr,增加插入行后的tr;arrTrOld:原模版表单行，有值单元格格式,不用另外拉的行都可以用
        Dim arrTr As ArrayList, arrTrIns As ArrayList, Rn As Integer, mRn As Integer, arrTrOld As ArrayList
        Dim oCell As Hashtable, lBaseRc As Integer
        Dim I As Integer, Cc As Integer

        lBaseRc = baseRC
        mRn = insertNum
        baseRC = baseRC + 1
        'baseRc:基数行(空表时第一行，有数据,第二行，都有数据，第三行)
        Dim sColInsed As String = "", ColNum As Integer
        ' The original row is kept so merge heads found there are changed in arrTab itself, not in
        ' the clone.
        arrTrOld = arrTab(lBaseRc)

        '2.复制空白列作基准(代表新插入的行)
        arrTr = PubWeb.CloneObject(arrTrOld, 1)
        ' Cell 0 of each row is skipped; columns start at 1.
        For Cc = 1 To arrTr.Count - 1
            oCell = arrTr(Cc)
            ' sColInsed holds the columns already handled by a merge, so a merge spanning several
            ' columns is widened only once.
            If Not PubWeb.f_itemExists(CStr(Cc), sColInsed, ",") _
                AndAlso ((oCell.ContainsKey("rowSpan") OrElse oCell.ContainsKey("mr"))) Then
                '处理并处理过一行多列相同的单元格
                expandArrV0_setMergeR(oCell, arrTab, arrTrOld, arrTr, sColInsed, lBaseRc, Cc, mRn)
            End If
            '3.空行,置值为空(清值的同时也要处理|mr,mc属性)
            If insertBlankRow Then
                ' Inserted rows start empty, and a cell locked as cantEdit gets back its saved
                ' style from sOld.
                oCell("v") = ""
                PubWeb.appendProp(oCell, "txt", "")
                PubWeb.removeProp(oCell, "src")
                If oCell.ContainsKey("sOld") _
                        AndAlso oCell("s") = CType(editStyle.cantEdit, Integer) Then
                    PubWeb.appendProp(oCell, "s", oCell("sOld"))
                End If
            End If
        Next

        '3.拉伸行哪些列要设为合并
        '拉伸行，哪些列为合并
        If sColInsed.Length > 0 Then
            sC = sColInsed.Split(",")
            ColNum = sC.Length
        End If
        '4.拷贝后放入正式数组
        For Rn = mRn To 1 Step -1
            ' Each inserted row is its own clone of the prepared row.
            arrTrIns = PubWeb.CloneObject(arrTr, 1)

            '插入行，其列合并处理,其mr加
            If ColNum > 0 Then
                For I = 0 To ColNum - 1
                    oCell = arrTrIns(CInt(sC(I)))
                    ' Rows go in at the same index in descending order, so the row at distance n
                    ' below the base ends up with mr increased by n. For example, base mr 0 and 3
                    ' inserts give mr 1, 2 and 3.
                    oCell("mr") = oCell("mr") + Rn
                Next
            End If
            arrTab.Insert(baseRC, arrTrIns)
        Next

    End Sub
#End Region


#Region "列扩展"
    ''' <summary>
    ''' Inserts insertNum copies of column baseRC after it in every row, using the row index iRow to
    ''' find merge heads.
    ''' </summary>
    Private Sub expandArrV0_C(ByRef arrTab As ArrayList, ByVal baseRC As Integer, ByVal insertNum As Integer, Optional ByVal insertBlankRow As Boolean = True)
        Dim arrTr As ArrayList, Cn As Integer
        Dim oCell As Hashtable, oCe As Hashtable, bSetMerge As Boolean = False
        Dim sRowInserted As String = "", iRow As Integer = -1
        Dim lInsRC As Integer = baseRC + 1

        For Each arrTr In arrTab
            iRow = iRow + 1
            bSetMerge = False
            oCell = PubWeb.CloneObject(arrTr(baseRC), 1)
            ' Only cells that head or belong to a merge are passed on; bSetMerge tells whether the
            ' copies join a horizontal merge.
            If oCell.ContainsKey("colSpan") OrElse oCell.ContainsKey("mc") OrElse oCell.ContainsKey("mr") Then
                bSetMerge = expandArrV0_setMergeC(oCell, arrTab, arrTr, sRowInserted, iRow, baseRC, insertNum)
            End If

            If insertBlankRow Then
                oCell("v") = ""
                PubWeb.appendProp(oCell, "txt", "")
                PubWeb.removeProp(oCell, "src")
                If oCell.ContainsKey("sOld") AndAlso oCell("s") = CType(editStyle.cantEdit, Integer) Then
                    PubWeb.appendProp(oCell, "s", oCell("sOld"))
                End If
            End If

            For Cn = insertNum To 1 Step -1
                oCe = PubWeb.CloneObject(oCell, 1)

                If bSetMerge Then
                    ' As with rows, the descending inserts leave the copy at distance n with mc
                    ' increased by n.
                    oCe("mc") = oCe("mc") + Cn
                End If
                arrTr.Insert(lInsRC, oCe)
            Next Cn
        Next
    End Sub


#End Region

#Region "设置行合并"
    ''' <summary>
    ''' Widens the vertical merge that covers column c of row r by insNum rows and shifts the mr
    ''' offsets of the rows below.
    ''' </summary>
    Private Sub expandArrV0_setMergeR(ByRef oCell As Hashtable, ByRef arrTab As ArrayList, ByRef arrTrOld As ArrayList, ByRef arrTrBase As ArrayList, _
                                                                            ByRef sC As String, ByVal r As Integer, ByVal c As Integer, ByVal insNum As Integer)
        Dim Rn As Integer, Cn As Integer, cCol As Integer, cRowNum As Integer
        Dim oCGb As Hashtable, oCellBase As Hashtable
        If PubWeb.f_itemExists(CStr(c), sC, ",") Then
            Return
        End If

        ' If the clone is the head, the real head stays in the original row; the clone loses
        ' rowSpan and gets style -5.
        If oCell.ContainsKey("rowSpan") Then
            '通过返回原始表单实现了克隆
            oCellBase = arrTrOld(c)
            oCell.Remove("rowSpan")
            PubWeb.appendProp(oCell, "s", -5)
        Else
            ' Otherwise the head is mr rows above.
            oCellBase = arrTab(r - oCell("mr"))(c)
        End If
        oCellBase("rowSpan") = oCellBase("rowSpan") + insNum
        cCol = PubWeb.getProp(oCellBase, "colSpan", 1) - 1
        '新插入行,相应列value和formula(或src)处理要重置(为了计算)
        If Not oCell.ContainsKey("mr") Then
            For Cn = 0 To cCol
                PubWeb.appendProp(arrTrBase(c + Cn), "mr", 0)
            Next
        End If

        ' Records every column of the merge in sC.
        If sC.Length > 0 Then sC = sC & ","
        sC = sC & CStr(c)
        For Cn = 1 To cCol
            sC = sC & "," & CStr(c + Cn)
        Next Cn

        ' This is the number of merged rows below r. For example, a head at row 5 with rowSpan 4,
        ' r=6 (mr 1) and insNum 2 gives rowSpan 6 and 2 rows, whose mr 2 and 3 become 4 and 5 once
        ' they move to rows 9 and 10.
        cRowNum = oCellBase("rowSpan") - oCell("mr") - 1 - insNum
        For Rn = 1 To cRowNum
            For Cn = 0 To cCol
                oCGb = arrTab(r + Rn)(c + Cn)
                oCGb("mr") = oCGb("mr") + insNum
            Next
        Next
    End Sub

    ''' <summary>
    ''' Column counterpart of the row merge. It returns False when the head has no colSpan, since a
    ''' purely vertical merge does not take in the new columns.
    ''' </summary>
    Private Function expandArrV0_setMergeC(ByRef oCell As Hashtable, ByRef arrTab As ArrayList, ByRef arrTrOld As ArrayList, _
                                                                            ByRef sR As String, ByVal r As Integer, ByVal c As Integer, ByVal insNum As Integer) As Boolean
        Dim oCellBase As Hashtable
        Dim CRn As Integer, Cn As Integer
        Dim oCGb As Hashtable, tR As Integer
        tR = r
        If oCell.ContainsKey("colSpan") Then
            '克隆
            oCellBase = arrTrOld(c)
            oCell.Remove("colSpan")
            PubWeb.appendProp(oCell, "s", -5)
        Else
            ' The head is found by going back mr rows and mc columns.
            tR = r - PubWeb.getProp(oCell, "mr", 0)
            oCellBase = arrTab(tR)(c - PubWeb.getProp(oCell, "mc", 0))
            If Not oCellBase.ContainsKey("colSpan") Then Return False
        End If
        ' sR lists the head rows already widened, so a head that also spans rows gets its colSpan
        ' raised once, not once per covered row.
        If Not PubWeb.f_itemExists(CStr(tR), sR, ",") Then
            oCellBase("colSpan") = oCellBase("colSpan") + insNum
            If sR.Length > 0 Then sR = sR & ","
            sR = sR & CStr(tR)
        End If
        If Not oCell.ContainsKey("mc") Then PubWeb.appendProp(oCell, "mc", 0)
        ' Counts the merged cells to the right of c in this row; they move insNum places right, so
        ' their mc grows by insNum.
        CRn = oCellBase("colSpan") - oCell("mc") - 1 - insNum
        For Cn = 1 To CRn
            oCGb = arrTrOld(c + Cn)
            oCGb("mc") = oCGb("mc") + insNum
        Next
        Return True
    End Function

#End Region
#End Region

#End Region

#Region "删除行列"
    ''' <summary>
    ''' Deletes delNum rows ("r") or columns ("c") from baseRc in the table that holds field f, or
    ''' in the field at sheet sh (zero-based), cell r, c.
    ''' </summary>
    Public Sub delRC(ByVal insertFlag As String, ByRef delNum As Integer, Optional ByRef baseRc As Integer = 0, Optional ByRef f As xlField = Nothing, _
                     Optional ByVal sh As Integer = 0, Optional ByVal r As Integer = 0, Optional ByVal c As Integer = 0)
        Dim lClr1 As Integer, lClr2 As Integer, lProcBase As Integer, lDelBase As Integer, lDelNum As Integer, lProcNum As Integer, lRC1 As Integer, lRC2 As Integer
        Dim sSh As String
        Dim oTsP As System.Xml.XmlElement, oFNode As System.Xml.XmlElement, oFIdNode As System.Xml.XmlElement
        Dim sClr As String
        If f Is Nothing Then
            ' Sheet numbers in the XML are one-based, hence sh + 1.
            oFNode = CType(moTsNode.SelectSingleNode("t/f[@sh='" & CStr(sh + 1) & "' and @r1<=" & CStr(r) & " and " & CStr(r) & "<=@r2 and @c1<=" & CStr(c) & " and " & CStr(c) & "<=@c2 ]"), XmlElement)
            oTsP = CType(oFNode.ParentNode, XmlElement)
            f = m_oTabs.GetFld(CInt(oFNode.GetAttribute("i")))
        Else
            oFIdNode = CType(moTsNode.SelectSingleNode("t/f[@i=" & f.fldId.ToString() & "]"), XmlElement)
            oTsP = CType(oFIdNode.ParentNode, XmlElement)
            sh = CInt(oTsP.GetAttribute("sh") - 1)
        End If
        lRC1 = CInt(oTsP.GetAttribute(insertFlag & "1"))
        lRC2 = CInt(oTsP.GetAttribute(insertFlag & "2"))
        ' For a table with s=4, the bounds come from its child field with hm=0 instead.
        If CDbl(oTsP.GetAttribute("s")) = 4 Then
            Dim oHm As System.Xml.XmlElement = CType(oTsP.SelectSingleNode("f[@hm=0]"), XmlElement)
            lRC1 = CInt(oHm.GetAttribute(insertFlag & "1"))
            lRC2 = CInt(oHm.GetAttribute(insertFlag & "2"))
            oHm = Nothing
        End If
        If baseRc < lRC1 Then
            baseRc = lRC1
        End If
        ' The deletion is clipped so it ends at lRC2.
        If lRC2 - baseRc + 1 < delNum Then
            delNum = lRC2 - baseRc + 1
        End If
        '模版行处理(首行、末行保留)
        If lRC2 - lRC1 + 1 <> 2 Then
            ' The template pass keeps the first and last row or column. For example, in 5..9 with
            ' base 5 and count 5, it processes 6..8. With base 7 and count 3, it moves up one and
            ' processes 6..8.
            lProcBase = baseRc
            lProcNum = delNum
            If lProcBase = lRC1 Then
                lProcBase = lProcBase + 1
                If lRC2 - lProcBase + 1 < lProcNum Then
                    lProcNum = lRC2 - lProcBase + 1
                End If
            End If
            If lRC2 - lProcBase + 1 = lProcNum Then
                If lProcBase = lRC1 + 1 Then
                    lProcNum = lProcNum - 1
                Else
                    lProcBase = lProcBase - 1
                End If
            End If
            If lProcNum > 0 Then
                delRc_procTp(insertFlag, oTsP, lProcBase, lProcNum, msPrintProp)
            End If
        End If
        lDelBase = baseRc
        ' At least two rows or columns always stay. For example, in 5..9 a request for 5 deletes
        ' 3; with exactly two nothing is deleted.
        lDelNum = Math.Min(delNum, lRC2 - lRC1 + 1 - 2)
        lClr1 = 0
        lClr2 = 0
        ' When the kept rows cannot be removed, they are cleared instead. In the 5..9 example,
        ' lClr1=5 and lClr2=9-3=6.
        If lDelBase = lRC1 AndAlso lDelNum < delNum Then
            lClr1 = lRC1
        End If
        If baseRc + delNum - 1 >= lRC2 AndAlso lDelBase <= lRC1 + 1 Then
            lClr2 = lRC2 - lDelNum
        End If
        If insertFlag = "r" Then
            delRowInArrV(sh, lDelBase, lDelNum)
        Else
            delColInArrV(sh, lDelBase, lDelNum)
        End If
        If lClr1 > 0 OrElse lClr2 > 0 Then
            ' Builds "5,6", "5" or "6" from the rows to clear.
            sClr = IIf(lClr1 > 0, lClr1, "") & IIf(lClr1 > 0 AndAlso lClr2 > 0, ",", "") & IIf(lClr2 > 0, lClr2, "")
            clearRow(f, sClr)
        End If
        sSh = oTsP.GetAttribute("sh")
        ' Formulas are recalculated with the XML's one-based sheet number.
        calFormulasOnExpened(False, insertFlag, lDelBase, lDelNum, CInt(sSh))
    End Sub
#End Region

#End Region
End Class
