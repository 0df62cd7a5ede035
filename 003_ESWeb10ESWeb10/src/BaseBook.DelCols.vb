' Deletes a block of columns from one sheet's cell grid, moArrV(sh), while keeping merged regions
' consistent. The grid is a list of rows, and each row is a list of Hashtable cells. A merge
' anchor carries colSpan and rowSpan, and each covered cell carries mc, its column distance from
' the anchor. Merges crossing the block are adjusted first, and only then are the columns removed,
' so every index used refers to positions before the deletion.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports ESCommon
Imports ESWCom10
Imports System.Web
Imports ESCal10
Imports Microsoft.VisualBasic
Imports Microsoft.Web.UI.WebControls
Imports ESSa11
Imports System.Math
Imports ESCore11


Partial Public Class BaseBook

    Private Sub delColInArrV(ByVal sh As Integer, ByVal baseRC As Integer, ByVal delNum As Integer)
        Dim arrR As ArrayList
        Dim a As ArrayList = moArrV.Item(sh)
        Dim arrCols As ArrayList
        Dim ii As Integer
        Dim h0 As Hashtable
        Dim h1 As Hashtable
        Dim f0 As Integer
        Dim f0c As Integer
        Dim r As Integer
        Dim leftStr As String
        Dim rightStr As String
        Dim mn As Integer
        Dim mx As Integer
        ' The merged row range from the sheet info bounds both adjustment passes; without it mn
        ' stays 0 and neither pass runs.
        Dim h As Hashtable = moSheetInfo.Item(sh)
        Dim rX0 As Integer
        Dim rx As Integer
        Dim rowNum As Integer

        ' 取出已 merge 的最大最小
        If h.ContainsKey("RngMergedMinR1") Then
            mn = CInt(h("RngMergedMinR1"))
            mx = CInt(h("RngMergedMaxR2"))
        End If
        h = Nothing
        leftStr = ""
        rightStr = ""
        ' 調整 colspan
        If baseRC - 1 >= 0 AndAlso mn > 0 Then
            For r = mn To mx
                If f_itemExists(r, leftStr, ",") Then
                    ' 如果已處理過
                    Continue For
                End If
                arrCols = a.Item(r)
                h0 = arrCols.Item(baseRC - 1)
                If Not h0.ContainsKey("colSpan") AndAlso Not h0.ContainsKey("mc") Then
                    ' 該 cell 不在合併區域內
                    Continue For
                End If
                If h0.ContainsKey("colSpan") Then
                    h1 = h0
                Else
                    h1 = arrCols.Item(baseRC - 1 - h0("mc"))
                End If
                ' Each row the merge spans is recorded in leftStr, so that merge is adjusted only
                ' once.
                rowNum = getProp(h1, "rowSpan", 1) - 1
                For rx = 0 To rowNum
                    If leftStr.Length > 0 Then leftStr = leftStr & ","
                    leftStr = leftStr & (r + rx).ToString
                Next
                f0 = h1("colSpan")
                ' f0c counts the merge's columns right of the block; e.g. anchor at 2 with colSpan
                ' 5, baseRC 4, delNum 2, checking column 3 (mc 1): f0c = 5-1-1-2 = 1, and colSpan
                ' becomes 5-Min(2,3) = 3.
                f0c = f0 - getProp(h0, "mc", 0) - 1 - delNum
                f0 = f0 - Min(delNum, f0c + delNum)
                If f0 > 1 Then
                    h1("colSpan") = f0
                Else
                    h1.Remove("colSpan")
                End If
                ' Cells right of the block will shift delNum columns closer to the anchor, so
                ' their mc drops by delNum.
                If f0c > 0 Then
                    For rx = 0 To rowNum
                        If rightStr.Length > 0 Then rightStr = rightStr & ","
                        rightStr = rightStr & (r + rx).ToString
                    Next
                    For rx = 0 To rowNum
                        arrR = a(r + rx)
                        For ii = 0 To f0c - 1
                            h0 = arrR.Item(baseRC + delNum + ii)
                            h0("mc") = h0("mc") - delNum
                        Next
                    Next
                End If
            Next
        End If
        ' Pass two handles a merge whose anchor lies inside the block and continues past it; rows
        ' recorded in rightStr are skipped.
        If mn > 0 AndAlso baseRC + delNum <= CType(a.Item(mn), ArrayList).Count - 1 Then
            For r = mn To mx
                If f_itemExists(r, rightStr, ",") Then
                    ' 如果已處理過
                    Continue For
                End If
                arrCols = a.Item(r)
                h0 = arrCols.Item(baseRC + delNum)
                If Not h0.ContainsKey("mc") Then Continue For
                h1 = arrCols.Item(baseRC + delNum - h0("mc"))
                rowNum = getProp(h1, "rowSpan", 1) - 1
                For rx = 0 To rowNum
                    If rightStr.Length > 0 Then rightStr = rightStr & ","
                    rightStr = rightStr & (r + rx).ToString
                Next
                f0 = h1("colSpan")
                ' e.g. anchor at 4 with colSpan 4, baseRC 3, delNum 2: the cell at 5 has mc 1, so
                ' 3 columns survive and that becomes the new colSpan.
                f0c = f0 - h0("mc")
                f0 = f0 - h0("mc")
                If f0 > 1 Then
                    h1("colSpan") = f0
                Else
                    h1.Remove("colSpan")
                End If

                arrCols.Remove(h0)
                ' 被合併的儲存格，不將sp刪掉，改成清空。
                h0 = CloneObject(h1, 1)
                appendProp(h0, "v", "")
                appendProp(h0, "txt", "")
                If h0.ContainsKey("src") Then h0.Remove("src")
                arrCols.Insert(baseRC + delNum, h0)
                ' Surviving cells are renumbered from the new anchor: the first loses mc, and
                ' later ones get mc 1, 2, and so on.
                For rx = 0 To rowNum
                    arrR = a(r + rx)
                    For ii = 0 To f0c - 1
                        h0 = arrR.Item(baseRC + delNum + ii)
                        If ii = 0 Then
                            ' 該欄第一個 cell
                            h0.Remove("mc")
                        Else
                            h0("mc") = ii
                        End If
                    Next
                Next
            Next
        End If
        ' Columns are removed from every row of the sheet, including rows outside the merged
        ' range.
        rX0 = a.Count
        For rx = 0 To rX0 - 1
            ' 從 baseRC (0:based) 開始刪除 delNum 欄
            a(rx).RemoveRange(baseRC, delNum)
        Next
    End Sub

End Class
