' Removes rows, or columns in tables that are not common_form, and keeps the workbook's other
' structures in line with the removal. Cell values can be emptied per row number across a whole
' table. The start and end attributes of XML range nodes are renumbered around a deleted block.
' Vertical merges in a sheet's cached row array (moArrV) are repaired before those rows are cut
' out. Attribute arithmetic relies on Visual Basic's late-bound conversion of attribute strings to
' numbers.
Imports System.Runtime.InteropServices
Imports ESCal10
Imports ESSa11

Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class BaseBook


    ''' <summary>
    ''' 清除指定行的所有单元格 实际值显示值 格式不清除
    ''' </summary>
    ''' <param name="rowLst">要清除的行 逗号分隔</param>
    Private Sub clearRow(ByRef f As xlField, ByVal rowLst As String)
        Dim asR() As String = rowLst.Split(",")
        Dim fd As xlField
        Dim t As xlTable = f.Parent
        Dim lC As Integer
        For lC = 1 To t.fieldNum
            fd = t(lC)
            ' Both bounds of rng are overwritten for every row, so one rng per field can serve
            ' every entry in rowLst.
            Dim rng As xlRng = fd.rng.clone
            For ii = 0 To asR.Length - 1
                Dim lR As Integer = asR(ii)
                ' In common_form tables the numbers address rows; otherwise they address columns.
                ' For example, "3,5" in another style narrows each field's range to column 3 and
                ' then to column 5.
                If t.Style = ESCore11.CESEnum_TabStyle.common_form Then
                    rng.r1 = lR
                    rng.r2 = lR
                Else
                    rng.c1 = lR
                    rng.c2 = lR
                End If
                ' The call runs once per field and per listed number, so a list of n numbers over
                ' fieldNum fields makes n × fieldNum calls.
                ClearRngVal(fd, rng, False, False, True, False)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Attribute names are built from insertAt plus "1", "2", "1_n" or "2_n", so one routine serves
    ''' either axis. flag selects the case: "up" trims the end of nodes that reach into the deleted
    ''' block, "middle" drops or re-bases nodes inside or starting in it, and "down" shifts nodes
    ''' lying wholly after it.
    ''' </summary>
    Private Sub delRc_procNode(ByRef oNl As System.xml.xmlNodeList, ByVal insertAt As String, ByVal lOldR2 As Integer, ByVal insertRowNum As Integer _
       , ByVal flag As String, ByVal removeAtt2 As Boolean, Optional ByVal removeAtt_n As Boolean = False, Optional ByVal isPara As Boolean = False)
        Dim oNde As System.xml.xmlElement
        If oNl.Count < 0 Then Exit Sub
        Dim lsr1 As Integer
        Dim oNlPc As System.xml.xmlNodeList = Nothing

        If flag = "up" Then
            For Each oNde In oNl
                ' Worked case: with lOldR2=6 and insertRowNum=2 the threshold is 7, so a node
                ' spanning 5-9 keeps its start and ends at 7.
                If oNde.GetAttribute(insertAt & "2") >= lOldR2 + insertRowNum - 1 Then
                    lsr1 = oNde.GetAttribute(insertAt & "2")
                    oNde.SetAttribute(insertAt & "2", oNde.GetAttribute(insertAt & "2") - insertRowNum)
                    ' The _n adjustments here run even when removeAtt2 is False, unlike those in
                    ' the Else branch, which need removeAtt2.
                    If removeAtt_n Then
                        If Not (isPara) Then '如果不是paragraph 
                            ' An rc node's own children are the pc nodes to fix. For an rng node
                            ' they are found under its parent at fc/fm/pc.
                            If oNde.Name = "rc" Then
                                oNlPc = oNde.ChildNodes
                            ElseIf oNde.Name = "rng" Then
                                oNlPc = oNde.parentNode.SelectNodes("fc/fm/pc")
                            End If
                            For Each oPcNode As System.xml.xmlElement In oNlPc
                                If oPcNode.Attributes.GetNamedItem(insertAt & "1_n") IsNot Nothing Then
                                    ' Only _n values lying beyond their base attribute are
                                    ' shifted; an _n at or before its base is left alone.
                                    If CLng(oPcNode.GetAttribute(insertAt & "1_n")) > CLng(oPcNode.GetAttribute(insertAt & "1")) Then
                                        oPcNode.SetAttribute(insertAt & "1_n", oPcNode.GetAttribute(insertAt & "1_n") - insertRowNum)
                                    End If
                                End If
                                If oPcNode.Attributes.GetNamedItem(insertAt & "2_n") IsNot Nothing Then
                                    If CLng(oPcNode.GetAttribute(insertAt & "2_n")) > CLng(oPcNode.GetAttribute(insertAt & "2")) Then
                                        oPcNode.SetAttribute(insertAt & "2_n", oPcNode.GetAttribute(insertAt & "2_n") - insertRowNum)
                                    End If
                                End If
                            Next
                        Else
                            If oNde.Attributes.GetNamedItem(insertAt & "2_n") IsNot Nothing Then
                                If CLng(oNde.GetAttribute(insertAt & "2_n")) >= lsr1 Then
                                    oNde.SetAttribute(insertAt & "2_n", oNde.GetAttribute(insertAt & "2_n") - insertRowNum)
                                End If
                            End If
                        End If
                    End If
                Else '被影响的行和前面行的界面减, 如：5-7 , lOldr2=6, 减后 5-6

                    ' lsr1 keeps the old end so that the amount the end is pulled back (lsr1 -
                    ' lOldR2) can be applied to the _n values below.
                    lsr1 = oNde.GetAttribute(insertAt & "2")
                    oNde.SetAttribute(insertAt & "2", lOldR2)
                    If removeAtt2 Then '如果是 ins 去删除 去掉 insertAt2 属性
                        ' A node whose start and end now match is stored with only its start
                        ' attribute, and its _n attributes are dropped with it.
                        If oNde.GetAttribute(insertAt & "2") = oNde.GetAttribute(insertAt & "1") Then
                            oNde.RemoveAttribute(insertAt & "2")
                            If removeAtt_n Then
                                If Not (isPara) Then '如果不是paragraph 
                                    If oNde.Name = "rc" Then
                                        oNlPc = oNde.ChildNodes
                                    ElseIf oNde.Name = "rng" Then
                                        oNlPc = oNde.parentNode.SelectNodes("fc/fm/pc")
                                    End If
                                    For Each oPcNode As System.xml.xmlElement In oNlPc
                                        oPcNode.RemoveAttribute(insertAt & "1_n")
                                        oPcNode.RemoveAttribute(insertAt & "2_n")
                                    Next
                                Else
                                    oNde.RemoveAttribute(insertAt & "2_n")
                                End If
                            End If
                        Else
                            If removeAtt_n Then
                                If Not (isPara) Then '如果不是paragraph
                                    If oNde.Name = "rc" Then
                                        oNlPc = oNde.ChildNodes
                                    ElseIf oNde.Name = "rng" Then
                                        oNlPc = oNde.parentNode.SelectNodes("fc/fm/pc")
                                    End If
                                    For Each oPcNode As System.xml.xmlElement In oNlPc
                                        If oPcNode.Attributes.GetNamedItem(insertAt & "1_n") IsNot Nothing Then
                                            If CLng(oPcNode.GetAttribute(insertAt & "1_n")) > CLng(oPcNode.GetAttribute(insertAt & "1")) Then
                                                ' The shift equals how far the end moved. An old end
                                                ' of 9 clamped to 6 moves a 1_n of 12 to 9.
                                                oPcNode.SetAttribute(insertAt & "1_n", oPcNode.GetAttribute(insertAt & "1_n") - lsr1 + lOldR2)
                                            End If
                                        End If
                                        If oPcNode.Attributes.GetNamedItem(insertAt & "2_n") IsNot Nothing Then
                                            If CLng(oPcNode.GetAttribute(insertAt & "2_n")) > CLng(oPcNode.GetAttribute(insertAt & "2")) Then
                                                oPcNode.SetAttribute(insertAt & "2_n", oPcNode.GetAttribute(insertAt & "2_n") - lsr1 + lOldR2)
                                            End If
                                        End If
                                    Next
                                Else
                                    If oNde.Attributes.GetNamedItem(insertAt & "2_n") IsNot Nothing Then
                                        If CLng(oNde.GetAttribute(insertAt & "2_n")) > lsr1 Then
                                            oNde.SetAttribute(insertAt & "2_n", oNde.GetAttribute(insertAt & "2_n") - lsr1 + lOldR2)
                                        End If
                                    End If

                                End If
                            End If
                        End If
                    End If

                End If
            Next
        ElseIf flag = "middle" Then
            For Each oNde In oNl
                ' Nodes with no end attribute, or with an end below lOldR2 + insertRowNum, are
                ' treated as lying inside the deleted block.
                If oNde.Attributes.GetNamedItem(insertAt & "2") Is Nothing OrElse oNde.GetAttribute(insertAt & "2") < lOldR2 + insertRowNum Then
                    ' pc nodes survive but are pinned to lOldR2. An rng wrapped in an fcs element
                    ' removes the whole fcs. Any other node is removed.
                    If oNde.LocalName = "pc" Then
                        oNde.SetAttribute(insertAt & "1", lOldR2)
                        If oNde.Attributes.GetNamedItem(insertAt & "2") Is Nothing Then
                            oNde.SetAttribute(insertAt & "2", oNde.GetAttribute(insertAt & "1"))
                        End If
                    ElseIf oNde.LocalName = "rng" AndAlso oNde.ParentNode.LocalName = "fcs" Then
                        oNde.ParentNode.ParentNode.RemoveChild(oNde.parentnode)
                    Else
                        oNde.ParentNode.RemoveChild(oNde)
                    End If
                Else
                    ' lsr1 keeps the old start for the _n arithmetic. With lOldR2=4 and
                    ' insertRowNum=2, a node spanning 5-8 becomes 5-6.
                    lsr1 = oNde.GetAttribute(insertAt & "1")
                    oNde.SetAttribute(insertAt & "1", lOldR2 + 1) '第一行和第二行 单元格行号的处理 5-6-7-8, 5,6行被删，其他行变为  1,1,2,3
                    oNde.SetAttribute(insertAt & "2", oNde.GetAttribute(insertAt & "2") - insertRowNum)
                    If removeAtt2 Then
                        If oNde.GetAttribute(insertAt & "2") = oNde.GetAttribute(insertAt & "1") Then
                            oNde.RemoveAttribute(insertAt & "2")

                            If removeAtt_n Then '处理 ins 去删除 去掉 _n 属性
                                If Not (isPara) Then '如果不是paragraph
                                    If oNde.Name = "rc" Then
                                        oNlPc = oNde.ChildNodes
                                    ElseIf oNde.Name = "rng" Then
                                        oNlPc = oNde.parentNode.SelectNodes("fc/fm/pc")
                                    End If
                                    For Each oPcNode As System.xml.xmlElement In oNlPc
                                        oPcNode.RemoveAttribute(insertAt & "1_n")
                                        oPcNode.RemoveAttribute(insertAt & "2_n")
                                    Next
                                Else
                                    oNde.RemoveAttribute(insertAt & "2_n")
                                End If
                            End If
                        Else
                            If removeAtt_n Then
                                '5-7 如果删除的是 5 - 6, 变为 1 - 2 , 加上原本的值 5. 变为  6 - 7, 6-1+5=10,11, 10-5+1=6,7
                                '6-7 如果删除的事6 ，变为 1-2，加上原本值5  6,7
                                ' ‘5-15  6-9  7-9   3-6  网纸  3-5  2-6  第一行随着4个///平移
                                If Not (isPara) Then '如果不是paragraph
                                    If oNde.Name = "rc" Then
                                        oNlPc = oNde.ChildNodes
                                    ElseIf oNde.Name = "rng" Then
                                        oNlPc = oNde.parentNode.SelectNodes("fc/fm/pc")
                                    End If
                                    For Each oPcNode As System.xml.xmlElement In oNlPc
                                        If oPcNode.Attributes.GetNamedItem(insertAt & "1_n") IsNot Nothing Then
                                            If CLng(oPcNode.GetAttribute(insertAt & "1_n")) > CLng(oPcNode.GetAttribute(insertAt & "1")) Then
                                                ' The shift is insertRowNum - (lsr1 - lOldR2 - 1).
                                                ' With lsr1=5, lOldR2=4 and insertRowNum=2 it is 2,
                                                ' so a 1_n of 9 becomes 7.
                                                oPcNode.SetAttribute(insertAt & "1_n", oPcNode.GetAttribute(insertAt & "1_n") - insertRowNum + lsr1 - lOldR2 - 1)
                                            End If
                                        End If
                                        If oPcNode.Attributes.GetNamedItem(insertAt & "2_n") IsNot Nothing Then
                                            If CLng(oPcNode.GetAttribute(insertAt & "2_n")) > CLng(oPcNode.GetAttribute(insertAt & "2")) Then
                                                oPcNode.SetAttribute(insertAt & "2_n", oPcNode.GetAttribute(insertAt & "2_n") - insertRowNum + lsr1 - lOldR2 - 1)
                                            End If
                                        End If
                                    Next
                                Else
                                    If oNde.Attributes.GetNamedItem(insertAt & "1_n") IsNot Nothing Then
                                        If CLng(oNde.GetAttribute(insertAt & "1_n")) > lsr1 Then
                                            ' The paragraph 1_n is re-based from the old start to
                                            ' the new start lOldR2 + 1. For example, 7 - 5 + 4 + 1
                                            ' gives 7 when the start stays at 5.
                                            oNde.SetAttribute(insertAt & "1_n", oNde.GetAttribute(insertAt & "1_n") - lsr1 + lOldR2 + 1)
                                        End If
                                    End If
                                    If oNde.Attributes.GetNamedItem(insertAt & "2_n") IsNot Nothing Then
                                        ' Adding insertRowNum back to the new end gives the old
                                        ' end, so only a 2_n beyond the old end is shifted.
                                        If CLng(oNde.GetAttribute(insertAt & "2_n")) > oNde.getAttribute(insertAt & "2") + insertRowNum Then
                                            oNde.SetAttribute(insertAt & "2_n", oNde.GetAttribute(insertAt & "2_n") - insertRowNum)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        ElseIf flag = "down" Then
            For Each oNde In oNl
                ' The start attribute is read without a presence check, so every node in oNl is
                ' expected to carry it. The other three attributes shift only if present.
                oNde.SetAttribute(insertAt & "1", oNde.GetAttribute(insertAt & "1") - insertRowNum)
                If oNde.Attributes.GetNamedItem(insertAt & "2") IsNot Nothing Then
                    oNde.SetAttribute(insertAt & "2", oNde.GetAttribute(insertAt & "2") - insertRowNum)
                End If
                If oNde.Attributes.GetNamedItem(insertAt & "1_n") IsNot Nothing Then
                    oNde.SetAttribute(insertAt & "1_n", oNde.GetAttribute(insertAt & "1_n") - insertRowNum)
                End If
                If oNde.Attributes.GetNamedItem(insertAt & "2_n") IsNot Nothing Then
                    oNde.SetAttribute(insertAt & "2_n", oNde.GetAttribute(insertAt & "2_n") - insertRowNum)
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Cells are Hashtables in per-row ArrayLists. A merge anchor holds rowSpan (and optionally
    ''' colSpan), and each covered cell below it holds mr, its row offset from the anchor. Both
    ''' merge passes index rows by their pre-deletion positions, so they must finish before
    ''' RemoveRange.
    ''' </summary>
    Private Sub delRowInArrV(ByVal sh As Integer, ByVal baseRC As Integer, ByVal delNum As Integer)
        Dim arrRow As ArrayList = moArrV(sh)
        Dim arrC As ArrayList
        Dim arrR As ArrayList
        Dim lC As Integer
        Dim h As Integer
        Dim c As Integer

        Dim htC As Hashtable
        Dim htf As Hashtable
        Dim mr As Integer
        Dim s As String
        Dim cl As String
        ' The merged-column bounds limit the scans. If the sheet records no merges, colMinMerge
        ' stays 0 and both passes are skipped.
        Dim htSheet As Hashtable = moSheetInfo(sh)
        Dim colMinMerge As Integer
        Dim colMaxMerge As Integer
        Dim r As Integer
        If htSheet.ContainsKey("RngMergedMinC1") Then
            colMinMerge = htSheet("RngMergedMinC1")
            colMaxMerge = htSheet("RngMergedMaxC2")
        End If
        htSheet = Nothing
        cl = ""
        s = ""
        ' The first pass looks at the row just above the block, where a merge may begin or run
        ' through.
        If baseRC - 1 >= 0 AndAlso colMinMerge > 0 Then
            arrC = arrRow(baseRC - 1)
            For lC = colMinMerge To colMaxMerge
                '如果在cl中 说明这个cell 有了值 不需要调处理
                If f_itemExists(lC, cl, ",") Then Continue For
                ' cl collects the columns already covered by a handled merge, so a merge wider
                ' than one column is processed only once.
                htC = arrC(lC)
                '获取到了cell
                If Not htC.ContainsKey("rowSpan") AndAlso Not htC.ContainsKey("mr") Then Continue For '属于合成行的，除了起始行的其他行flow
                If htC.ContainsKey("rowSpan") Then
                    htf = htC
                Else '合成单元格下面的行
                    ' A covered cell finds its anchor by stepping mr rows up from the row above
                    ' the block.
                    htf = (arrRow(baseRC - 1 - htC("mr")))(lC)
                End If
                c = getProp(htf, "colSpan", 1) - 1
                For i = 0 To c
                    If cl.Length > 0 Then cl &= ","
                    cl &= (lC + i).ToString
                Next
                h = htf("rowSpan")
                ' Here mr becomes the number of merged rows left below the block. Anchor at row 2
                ' with rowSpan 5, baseRC=4, delNum=2: the offset is 1, so mr=5-1-2-1=1 and the
                ' span shrinks to 3. A negative mr means the merge ended inside the block.
                mr = h - getProp(htC, "mr", 0) - delNum - 1
                ' rowSpan shrinks by the deleted rows it covers, e.g. 5 becomes 3 when two of its
                ' rows go. A span of 1 or less drops the key, so the cell stops being an anchor.
                h -= If(mr < 0, delNum + mr, delNum)
                If h > 1 Then
                    htf("rowSpan") = h
                Else
                    htf.Remove("rowSpan")
                End If
                ' s records these columns, so the second pass does not handle the same merge
                ' again.
                If mr > 0 Then
                    For i = 0 To c
                        If s.Length > 0 Then s &= ","
                        s &= (lC + i).ToString
                    Next
                    For r = 0 To mr - 1
                        arrR = arrRow(baseRC + delNum + r)
                        For i = 0 To c
                            htC = arrR(lC + i)
                            ' Surviving rows move up by delNum, so their offset drops by delNum.
                            ' In the example, row 6's mr goes from 4 to 2.
                            htC("mr") -= delNum
                        Next
                    Next
                End If
            Next
        End If


        'end merge cell

        If baseRC + delNum <= arrRow.Count - 1 AndAlso colMinMerge > 0 Then
            ' The second pass handles merges whose anchor lies inside the deleted block but whose
            ' span continues below it. The first row after the block becomes the new anchor.
            arrC = arrRow(baseRC + delNum)
            For lC = colMinMerge To colMaxMerge
                '如果在cl中 说明这个cell 有了值 不需要调处理
                If f_itemExists(lC, s, ",") Then Continue For
                htC = arrC(lC)
                '获取到了cell
                If Not htC.ContainsKey("mr") Then Continue For '属于合成行的，除了起始行的其他行flow
                ' The old anchor is found by stepping mr rows up from this row, which lands inside
                ' the block.
                htf = (arrRow(baseRC + delNum - htC("mr")))(lC)
                c = getProp(htf, "colSpan", 1) - 1
                For i = 0 To c
                    If s.Length > 0 Then s &= ","
                    s &= (lC + i).ToString
                Next
                h = htf("rowSpan")
                ' Here mr is the count of rows from this row to the span's end. Anchor at row 4
                ' with rowSpan 4, baseRC=3, delNum=2: this row is 5 with offset 1, so mr=3 and the
                ' span becomes 3.
                mr = h - htC("mr")
                h -= htC("mr")
                If h > 1 Then
                    htf("rowSpan") = h
                Else
                    htf.Remove("rowSpan")
                End If
                ' The covered cell is replaced at the same index by a clone of the adjusted
                ' anchor. The clone has v and txt passed to appendProp as empty strings and src
                ' removed.
                arrC.Remove(htC)
                htC = CType(CloneObject(htf, 1), Hashtable)
                appendProp(htC, "v", "")
                appendProp(htC, "txt", "")
                If htC.ContainsKey("src") Then htC.Remove("src")
                arrC.Insert(lC, htC)

                For r = 0 To mr - 1
                    arrR = arrRow(baseRC + delNum + r)
                    For i = 0 To c
                        htC = arrR(lC + i)
                        ' The new anchor row loses mr, and the rows below get offsets 1, 2 and so
                        ' on. In the example, rows 6 and 7 get mr 1 and 2.
                        If r = 0 Then '第一个
                            htC.Remove("mr")
                        Else
                            htC("mr") = r
                        End If
                    Next
                Next
            Next
        End If

        ' Removal comes last because every index above refers to positions before the deletion.
        arrRow.RemoveRange(baseRC, delNum)
    End Sub

End Class
