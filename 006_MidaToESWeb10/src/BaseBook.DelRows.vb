' Supports deleting rows in a BaseBook in three independent ways, and none of them calls the
' others here. clearRow blanks values at listed row or column indexes in every field of a table
' through ClearRngVal. delRc_procNode rewrites the numeric start, end and "_n" coordinate
' attributes of XML nodes after a block of rows or columns is removed. Depending on the flag the
' caller passes, it clips, shifts or deletes each node. delRowInArrV removes rows from the
' per-sheet cell grid in moArrV, after first repairing the rowSpan anchors and "mr" offsets of
' vertical merges, using the merged column range stored in moSheetInfo.
Option Explicit On
Imports System.Collections
Imports System.Xml
Imports System.Collections.Generic
Imports Microsoft.VisualBasic

Partial Public Class BaseBook


    ''' <summary>
    ''' Every field of f's parent table is cleared, not only f. For each field, its range is cloned
    ''' once and narrowed to a single row or column for each index in rowLst, then passed to
    ''' ClearRngVal. Each comma-separated item must convert to an Integer, so "3,5" clears two lines
    ''' in every field.
    ''' </summary>
    Private Sub clearRow(ByRef f As xlField, ByVal rowLst As String)
        Dim t As xlTable = f.Parent
        Dim aR() As String = rowLst.Split(",")
        Dim f2 As xlField
        Dim r As Integer

        For c As Integer = 1 To t.fieldNum
            f2 = t(c)

            ' One clone serves all indexes of this field, because both bounds on the chosen axis
            ' are overwritten on every pass.
            Dim rng As xlRng = f2.rng.clone
            For i As Integer = 0 To aR.Length - 1
                r = aR(i)

                ' Style 2 narrows r1..r2 to the index; any other Style narrows c1..c2, so for
                ' those tables the indexes are column numbers.
                If t.Style = 2 Then '按行
                    rng.r1 = r
                    rng.r2 = r
                Else '按列
                    rng.c1 = r
                    rng.c2 = r
                End If

                ClearRngVal(f2, rng, False, False, True, False)
            Next i
        Next c
    End Sub


    ''' <summary>
    ''' Adjusts the nodes in oNl after insertRowNum rows or columns are removed. insertAt is the
    ''' attribute prefix: with prefix p, a node spans p1..p2, and p1_n/p2_n are extra bounds kept
    ''' beside that span. Attribute text becomes a number through late-bound arithmetic and
    ''' comparison, and the result is written back as text. "up", "middle" and "down" each get their
    ''' own treatment, and any other flag changes nothing. removeAtt2 collapses a span whose end
    ''' equals its start. removeAtt_n also updates _n bounds, on child pc nodes when isPara is False
    ''' or on the node itself when it is True.
    ''' </summary>
    Private Sub delRc_procNode(ByRef oNl As XmlNodeList, ByVal insertAt As String, ByVal lOldR2 As Integer, ByVal insertRowNum As Integer, ByVal flag As String, ByVal removeAtt2 As Boolean, Optional ByVal removeAtt_n As Boolean = False, Optional ByVal isPara As Boolean = False)
        Dim lr As Integer
        Dim oNlFc As XmlNodeList = Nothing
        Dim oEle As XmlElement
        Dim oEle2 As XmlElement
        If oNl.Count < 0 Then
            Return
        End If
        If flag = "up" Then
            For Each oEle In oNl
                ' An end at or past lOldR2 + insertRowNum - 1 shifts back by the full count. With
                ' lOldR2 4 and insertRowNum 2, an end of 7 becomes 5, while an end of 4 takes the
                ' else branch and is set to 4.
                If oEle.GetAttribute(insertAt & "2") >= lOldR2 + insertRowNum - 1 Then
                    ' lr keeps the old end so the isPara case below can compare p2_n against it.
                    lr = oEle.GetAttribute(insertAt & "2")
                    oEle.SetAttribute(insertAt & "2", oEle.GetAttribute(insertAt & "2") - insertRowNum)
                    If removeAtt_n Then
                        If isPara = False Then
                            ' An rc node keeps its _n bounds on its direct children; an rng node
                            ' keeps them on the pc nodes reached by fc/fm/pc from its parent.
                            If oEle.Name = "rc" Then
                                oNlFc = oEle.ChildNodes
                            ElseIf oEle.Name = "rng" Then
                                oNlFc = oEle.ParentNode.SelectNodes("fc/fm/pc")
                            End If
                            For Each oEle2 In oNlFc
                                If oEle2.Attributes.GetNamedItem(insertAt & "1_n") IsNot Nothing Then
                                    ' Only _n bounds lying beyond the child's own start or end
                                    ' move, and they move by the same count as the node's end.
                                    If CLng(oEle2.GetAttribute(insertAt & "1_n")) > CLng(oEle2.GetAttribute(insertAt & "1")) Then
                                        oEle2.SetAttribute(insertAt & "1_n", oEle2.GetAttribute(insertAt & "1_n") - insertRowNum)
                                    End If
                                End If
                                If oEle2.Attributes.GetNamedItem(insertAt & "2_n") IsNot Nothing Then
                                    If CLng(oEle2.GetAttribute(insertAt & "2_n")) > CLng(oEle2.GetAttribute(insertAt & "2")) Then
                                        oEle2.SetAttribute(insertAt & "2_n", oEle2.GetAttribute(insertAt & "2_n") - insertRowNum)
                                    End If
                                End If
                            Next
                        Else
                            If oEle.Attributes.GetNamedItem(insertAt & "2_n") IsNot Nothing Then
                                ' In the isPara case the node's own p2_n shifts when it is at or
                                ' past the old end.
                                If CLng(oEle.GetAttribute(insertAt & "2_n")) >= lr Then
                                    oEle.SetAttribute(insertAt & "2_n", oEle.GetAttribute(insertAt & "2_n") - insertRowNum)
                                End If
                            End If
                        End If
                    End If
                Else
                    ' An end below the threshold is clipped to lOldR2, and lr keeps the old end so
                    ' the _n bounds can move by the same distance, lr - lOldR2.
                    lr = oEle.GetAttribute(insertAt & "2")
                    oEle.SetAttribute(insertAt & "2", lOldR2)
                    If removeAtt2 Then
                        ' This compares the attribute texts. When they are equal the span covers
                        ' one row or column, so the end attribute is dropped, and with removeAtt_n
                        ' every _n bound is dropped too.
                        If oEle.GetAttribute(insertAt & "2") = oEle.GetAttribute(insertAt & "1") Then
                            oEle.RemoveAttribute(insertAt & "2")
                            If removeAtt_n Then
                                If isPara = False Then
                                    If oEle.Name = "rc" Then
                                        oNlFc = oEle.ChildNodes
                                    ElseIf oEle.Name = "rng" Then
                                        oNlFc = oEle.ParentNode.SelectNodes("fc/fm/pc")
                                    End If
                                    For Each oEle2 In oNlFc
                                        oEle2.RemoveAttribute(insertAt & "1_n")
                                        oEle2.RemoveAttribute(insertAt & "2_n")
                                    Next
                                Else
                                    oEle.RemoveAttribute(insertAt & "2_n")
                                End If
                            End If
                        Else
                            If removeAtt_n Then
                                If isPara = False Then
                                    If oEle.Name = "rc" Then
                                        oNlFc = oEle.ChildNodes
                                    ElseIf oEle.Name = "rng" Then
                                        oNlFc = oEle.ParentNode.SelectNodes("fc/fm/pc")
                                    End If
                                    For Each oEle2 In oNlFc
                                        If oEle2.Attributes.GetNamedItem(insertAt & "1_n") IsNot Nothing Then
                                            If CLng(oEle2.GetAttribute(insertAt & "1_n")) > CLng(oEle2.GetAttribute(insertAt & "1")) Then
                                                ' With lOldR2 4 and lr 6, a bound of 9 becomes 7,
                                                ' matching the 2 the end moved.
                                                oEle2.SetAttribute(insertAt & "1_n", oEle2.GetAttribute(insertAt & "1_n") - lr + lOldR2)
                                            End If
                                        End If
                                        If oEle2.Attributes.GetNamedItem(insertAt & "2_n") IsNot Nothing Then
                                            If CLng(oEle2.GetAttribute(insertAt & "2_n")) > CLng(oEle2.GetAttribute(insertAt & "2")) Then
                                                oEle2.SetAttribute(insertAt & "2_n", oEle2.GetAttribute(insertAt & "2_n") - lr + lOldR2)
                                            End If
                                        End If
                                    Next
                                Else
                                    If oEle.Attributes.GetNamedItem(insertAt & "2_n") IsNot Nothing Then
                                        If CLng(oEle.GetAttribute(insertAt & "2_n")) > lr Then
                                            oEle.SetAttribute(insertAt & "2_n", oEle.GetAttribute(insertAt & "2_n") - lr + lOldR2)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        ElseIf flag = "middle" Then
            For Each oEle In oNl
                ' A node ending at or after lOldR2 + insertRowNum survives: its start becomes
                ' lOldR2 + 1 and its end shifts back by insertRowNum. With lOldR2 4 and
                ' insertRowNum 2, a node spanning 5..9 becomes 5..7.
                If (oEle.Attributes.GetNamedItem(insertAt & "2") IsNot Nothing AndAlso oEle.GetAttribute(insertAt & "2") >= lOldR2 + insertRowNum) Then '大于插入行
                    ' lr holds the old start, so the start moves by lr - lOldR2 - 1.
                    lr = oEle.GetAttribute(insertAt & "1")
                    oEle.SetAttribute(insertAt & "1", lOldR2 + 1)
                    oEle.SetAttribute(insertAt & "2", oEle.GetAttribute(insertAt & "2") - insertRowNum)
                    If removeAtt2 Then
                        If oEle.GetAttribute(insertAt & "2") = oEle.GetAttribute(insertAt & "1") Then
                            oEle.RemoveAttribute(insertAt & "2")
                            If removeAtt_n Then
                                If isPara = False Then
                                    If oEle.Name = "rc" Then
                                        oNlFc = oEle.ChildNodes
                                    ElseIf oEle.Name = "rng" Then
                                        oNlFc = oEle.ParentNode.SelectNodes("fc/fm/pc")
                                    End If
                                    For Each oEle2 In oNlFc
                                        oEle2.RemoveAttribute(insertAt & "1_n")
                                        oEle2.RemoveAttribute(insertAt & "2_n")
                                    Next
                                Else
                                    oEle.RemoveAttribute(insertAt & "2_n")
                                End If
                            End If
                        Else
                            If removeAtt_n Then
                                If isPara = False Then
                                    If oEle.Name = "rc" Then
                                        oNlFc = oEle.ChildNodes
                                    ElseIf oEle.Name = "rng" Then
                                        oNlFc = oEle.ParentNode.SelectNodes("fc/fm/pc")
                                    End If
                                    For Each oEle2 In oNlFc
                                        If oEle2.Attributes.GetNamedItem(insertAt & "1_n") IsNot Nothing Then
                                            If CLng(oEle2.GetAttribute(insertAt & "1_n")) > CLng(oEle2.GetAttribute(insertAt & "1")) Then
                                                ' Child bounds move by insertRowNum minus the
                                                ' start's shift. With lOldR2 4, insertRowNum 2 and
                                                ' lr 6, a bound of 8 becomes 7.
                                                oEle2.SetAttribute(insertAt & "1_n", oEle2.GetAttribute(insertAt & "1_n") - insertRowNum + lr - lOldR2 - 1)
                                            End If
                                        End If
                                        If oEle2.Attributes.GetNamedItem(insertAt & "2_n") IsNot Nothing Then
                                            If CLng(oEle2.GetAttribute(insertAt & "2_n")) > CLng(oEle2.GetAttribute(insertAt & "2")) Then
                                                oEle2.SetAttribute(insertAt & "2_n", oEle2.GetAttribute(insertAt & "2_n") - insertRowNum + lr - lOldR2 - 1)
                                            End If
                                        End If
                                    Next
                                Else
                                    ' The node's own p1_n moves by the same distance as its start.
                                    ' p2_n moves by insertRowNum only when it lay past the old
                                    ' end, which is the new end plus insertRowNum.
                                    If oEle.Attributes.GetNamedItem(insertAt & "1_n") IsNot Nothing Then
                                        If CLng(oEle.GetAttribute(insertAt & "1_n")) > lr Then
                                            oEle.SetAttribute(insertAt & "1_n", oEle.GetAttribute(insertAt & "1_n") - lr + lOldR2 + 1)
                                        End If
                                    End If
                                    If oEle.Attributes.GetNamedItem(insertAt & "2_n") IsNot Nothing Then
                                        If CLng(oEle.GetAttribute(insertAt & "2_n")) > (oEle.GetAttribute(insertAt & "2") + insertRowNum) Then
                                            oEle.SetAttribute(insertAt & "2_n", oEle.GetAttribute(insertAt & "2_n") - insertRowNum)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else '小于插入行
                    ' This branch takes nodes that have no end or that end before lOldR2 +
                    ' insertRowNum. A pc node is kept and pinned to lOldR2, and gets an end equal
                    ' to its start if it had none. An rng directly under fcs removes its whole fcs
                    ' element. Any other node is removed from its parent.
                    If oEle.LocalName = "pc" Then
                        oEle.SetAttribute(insertAt & "1", lOldR2)
                        If oEle.Attributes.GetNamedItem(insertAt & "2") Is Nothing Then
                            oEle.SetAttribute(insertAt & "2", oEle.GetAttribute(insertAt & "1"))
                        End If
                    ElseIf oEle.LocalName = "rng" AndAlso oEle.ParentNode.LocalName = "fcs" Then
                        '删除rng
                        oEle.ParentNode.ParentNode.RemoveChild(oEle.ParentNode)
                    Else
                        oEle.ParentNode.RemoveChild(oEle) '删除行中 小于删除行的节点
                    End If
                End If
            Next
        ElseIf flag = "down" Then
            For Each oEle In oNl
                ' Every node shifts back by insertRowNum on its start and on each end or _n bound
                ' it carries. The start is read unconditionally, so nodes sent with "down" carry
                ' p1.
                oEle.SetAttribute(insertAt & "1", oEle.GetAttribute(insertAt & "1") - insertRowNum)
                If oEle.Attributes.GetNamedItem(insertAt & "2") IsNot Nothing Then
                    oEle.SetAttribute(insertAt & "2", oEle.GetAttribute(insertAt & "2") - insertRowNum)
                End If
                If oEle.Attributes.GetNamedItem(insertAt & "1_n") IsNot Nothing Then
                    oEle.SetAttribute(insertAt & "1_n", oEle.GetAttribute(insertAt & "1_n") - insertRowNum)
                End If
                If oEle.Attributes.GetNamedItem(insertAt & "2_n") IsNot Nothing Then
                    oEle.SetAttribute(insertAt & "2_n", oEle.GetAttribute(insertAt & "2_n") - insertRowNum)
                End If
            Next
        End If
    End Sub

    '删除行，更新arrV对象
    Private Sub delRowInArrV(ByVal sh As Integer, ByVal baseRC As Integer, ByVal delNum As Integer)
        ' Removes delNum rows from sheet sh's grid, starting at baseRC. Before that, it shrinks
        ' the merges that cross the block. A merge running through the row above loses the
        ' deleted rows it covers, and a merge continuing below gets a new anchor in the first remaining row.
        Dim arrRow As ArrayList
        ' Each entry of moArrV(sh) is a row ArrayList of cell Hashtables indexed by column. An
        ' anchor cell carries rowSpan and possibly colSpan; a covered cell carries mr, its row
        ' distance below the anchor in the same column.
        Dim arrArrRow As ArrayList = moArrV(sh)
        Dim arrC As ArrayList
        Dim c As Integer
        Dim c1 As Integer
        Dim c2 As Integer
        Dim i As Integer
        Dim t As Integer
        Dim htPC As Hashtable
        Dim htMergedPc As Hashtable
        Dim d As Integer
        Dim htSheetInfo As Hashtable = moSheetInfo(sh)
        Dim lstSkip As String = ""
        Dim lstSkipNext As String = ""
        Dim iTmp As Integer
        ' With no recorded merged column range, c1 stays 0, both merge passes are skipped, and
        ' only the rows are removed.
        If htSheetInfo.ContainsKey("RngMergedMinC1") Then
            c1 = htSheetInfo("RngMergedMinC1")
            c2 = htSheetInfo("RngMergedMaxC2")
        End If
        htSheetInfo = Nothing
        '处理上面,有rowSpan及mr的
        If baseRC - 1 >= 0 AndAlso c1 > 0 Then
            arrC = arrArrRow(baseRC - 1)
            For c = c1 To c2
                ' lstSkip holds columns already handled as part of a wider merge, so a merge
                ' spanning several columns is shrunk only once.
                If (f_itemExists(c, lstSkip, ",")) Then
                    Continue For
                End If
                htPC = arrC(c)
                If htPC.ContainsKey("rowSpan") OrElse htPC.ContainsKey("mr") Then
                    If htPC.ContainsKey("rowSpan") Then
                        htMergedPc = htPC
                    Else
                        ' A covered cell finds its anchor mr rows higher in the same column.
                        htMergedPc = arrArrRow(baseRC - 1 - htPC("mr"))(c)
                    End If
                    t = getProp(htMergedPc, "colSpan", 1) - 1
                    For i = 0 To t
                        If lstSkip.Length > 0 Then
                            lstSkip &= ","
                        End If
                        lstSkip &= (c + i).ToString
                    Next i
                    iTmp = htMergedPc("rowSpan")
                    ' For example, rowSpan 5, mr 1 and delNum 2 give d = 1, so mr drops by 2 in
                    ' the 1 row that follows the deleted block.
                    d = iTmp - getProp(htPC, "mr", 0) - delNum - 1
                    ' d < 0 means the merge ends inside the block, so only its rows after the row
                    ' above are cut. With rowSpan 3, mr 0 and delNum 5, d is -3 and the span drops
                    ' to 1, which removes rowSpan.
                    iTmp -= If(d < 0, delNum + d, delNum)
                    If iTmp > 1 Then
                        htMergedPc("rowSpan") = iTmp
                    Else
                        htMergedPc.Remove("rowSpan")
                    End If

                    ' The d rows after the block stay in the merge but sit delNum rows closer to
                    ' the anchor. Their columns go into lstSkipNext so the lower pass leaves them
                    ' alone.
                    If d > 0 Then
                        '下一行的,有跨行 mr
                        For i = 0 To t
                            If lstSkipNext.Length > 0 Then
                                lstSkipNext &= ","
                            End If
                            lstSkipNext &= (c + i).ToString
                        Next i

                        For r As Integer = 0 To d - 1
                            ' These are positions before removal, which is why the rows are
                            ' removed only at the end.
                            arrRow = arrArrRow(baseRC + delNum + r)
                            For i = 0 To t
                                htPC = arrRow(c + i)
                                htPC("mr") -= delNum
                            Next i
                        Next r
                    End If
                End If
            Next c
        End If

        '处理下面，有rowSpan及mr的
        If baseRC + delNum <= arrArrRow.Count - 1 AndAlso c1 > 0 Then
            arrC = arrArrRow(baseRC + delNum)
            For c = c1 To c2
                If (f_itemExists(c, lstSkipNext, ",")) Then
                    Continue For
                End If
                htPC = arrC(c)
                If htPC.ContainsKey("mr") Then
                    htMergedPc = arrArrRow(baseRC + delNum - htPC("mr"))(c)
                    t = getProp(htMergedPc, "colSpan", 1) - 1

                    For i = 0 To t
                        If lstSkipNext.Length > 0 Then
                            lstSkipNext &= ","
                        End If
                        lstSkipNext &= (c + i).ToString
                    Next i
                    iTmp = htMergedPc("rowSpan")                                                    '9 - 2 = 7
                    ' d counts the merge rows from this row to the merge's end, and it is also the
                    ' new span.
                    d = iTmp - htPC("mr")
                    iTmp = iTmp - htPC("mr")                                                        '7 = 9 - 2
                    ' The old anchor is updated first so the clone below inherits the new span, or
                    ' no rowSpan when that span is 1.
                    If iTmp > 1 Then
                        htMergedPc("rowSpan") = iTmp
                    Else
                        htMergedPc.Remove("rowSpan")
                    End If

                    ' The covered cell is replaced in place by a copy of the anchor whose v and
                    ' txt are given empty values through appendProp and whose src is removed,
                    ' which makes this row the merge's new top.
                    arrC.Remove(htPC)

                    '第二行
                    htPC = CloneObject(htMergedPc, 1)
                    appendProp(htPC, "v", "")
                    appendProp(htPC, "txt", "")
                    If htPC.ContainsKey("src") Then htPC.Remove("src")

                    arrC.Insert(c, htPC)

                    '继续产生行
                    For r As Integer = 0 To d - 1
                        arrRow = arrArrRow(baseRC + delNum + r)
                        For i = 0 To t
                            htPC = arrRow(c + i)
                            If r = 0 Then
                                htPC.Remove("mr")
                            Else
                                htPC("mr") = r
                            End If
                        Next i
                    Next r
                End If
            Next c
        End If
        ' Removing the rows last keeps every index used above valid. After this, the rows after
        ' the block move up by delNum.
        arrArrRow.RemoveRange(baseRC, delNum)
    End Sub

End Class
