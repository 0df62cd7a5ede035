' Works out which cells of the workbook must trigger an automatic postback and marks those cells.
' It also reads and type-checks cell values for XML, prunes sheets from the template XML, copies
' cell values into the layout XML, evaluates format conditions and locks formula cells.
' GetAutoPostbackCells clears mhAutoPostbackCells and then refills it from formula parameters,
' validation rules, chart sources and format-condition ranges. Each source sets its own bit (1, 2,
' 4, 8) against a sheet/row/column key. setTdAtt_AutoChg then copies each bit set into the
' matching cell hashtable of moArrV as "auto", so the table must be built before it runs, as
' case_getAutoPostbackCells does.
Option Strict Off
Option Explicit On


Imports System.Xml
Imports System.Xml.Serialization
Imports System.Math

Imports ES

Partial Public Class BaseBook

    ''' <summary>
    ''' Returns the "v" entry of the cell hashtable at arrV(sheetNo)(r)(c), and can also check that
    ''' value against the type code bt. Every error found is appended to errSpec, while hasError and
    ''' errSheetno keep only the first sheet that failed. The value is returned even when it fails
    ''' the check.
    ''' </summary>
    Private Function getValForXml(ByVal arrV As ArrayList,
                                  ByVal sheetNo As Integer,
                                  ByVal r As Integer,
                                  ByVal c As Integer,
                                  ByRef hasError As Boolean,
                                  ByRef errSheetno As Integer,
                                  ByRef errSpec As ArrayList,
                                  Optional ByVal needChkDataType As Boolean = False,
                                  Optional ByVal bt As Integer = 0) As String
        Dim x As String
        Dim sErr As String
        Dim hErr As Hashtable
        x = CStr(CType(arrV(sheetNo)(r)(c), Hashtable)("v"))
        ' For numeric type 1 only, a value strictly between 0 and 1 (for example 0.25) is
        ' re-rendered through Format with an empty format string; 0, 1 and negatives keep their
        ' text.
        If bt = 1 AndAlso IsNumeric(x) Then
            If CDbl(x) > 0 And CDbl(x) < 1 Then
                x = Format(CDbl(x), "")
            End If
        End If
        If needChkDataType Then
            sErr = ""
            ' Blank values are never flagged. Type 1 must pass IsNumeric and type 3 must pass
            ' IsDate; any other bt is not checked.
            If x.Trim <> "" Then
                Select Case bt
                    Case 1
                        If Not IsNumeric(x) Then
                            sErr = "#"
                        End If
                    Case 3
                        If Not IsDate(x) Then
                            sErr = "d"
                        End If
                End Select
                If sErr <> "" Then
                    ' Only the first failure sets errSheetno, so later failures on other sheets
                    ' leave it pointing at the earliest one.
                    If Not hasError Then
                        hasError = True
                        errSheetno = sheetNo
                    End If
                    ' Each error entry records sheet (t), row (r), column (c) and the code "#"
                    ' (not numeric) or "d" (not a date).
                    hErr = New Hashtable
                    hErr.Add("t", sheetNo)
                    hErr.Add("r", r)
                    hErr.Add("c", c)
                    hErr.Add("err", sErr)
                    errSpec.Add(hErr)
                End If
            End If
        End If
        Return x
    End Function

    ''' <summary>删除D中多余的Sheet，速度会比较慢。
    ''' </summary>
    Private Sub print_cutSheet(ByRef tpRoot As XmlElement, ByRef DNode As XmlElement, ByVal sh As Integer)
        Dim xNodes As XmlNodeList
        Dim x As XmlElement
        Dim y As XmlElement
        Dim toDeleteSheets As String = ""
        Dim tmpStr As String
        ' With sh above -1, every sheet except sh is listed for deletion; sh = -1 keeps all sheets
        ' except hidden ones, which are always added below.
        If sh > -1 Then
            xNodes = tpRoot.SelectNodes("WebContent/bk/sh[@i!=" & sh & "]")
            If xNodes.Count > 0 Then
                For Each x In xNodes
                    PubWeb.f_appItemToList(x.GetAttribute("i"), toDeleteSheets, ",")
                Next
            End If
        End If
        xNodes = tpRoot.SelectNodes("WebContent/bk/sh[@hide=1]")
        If xNodes.Count > 0 Then
            For Each x In xNodes
                PubWeb.f_appItemToList(x.GetAttribute("i"), toDeleteSheets, ",")
            Next
        End If
        If toDeleteSheets <> "" Then
            ' Both the list and the attribute are wrapped in commas so that matching is exact.
            ' With the list "2,5" the test string is ",2,5,", so sheet 5 matches as ",5," while
            ' sheet 1 (",1,") and sheet 25 (",25,") do not.
            tmpStr = "[contains('," & toDeleteSheets & ",',concat(',',@sh,','))]"
            xNodes = tpRoot.SelectNodes("ts/t" & tmpStr)
            ' Each removed ts/t node also takes out the DNode t with the same i, so both trees
            ' stay in step.
            For Each x In xNodes
                x.ParentNode.RemoveChild(x)
                y = DNode.SelectSingleNode("t[@i=" & x.GetAttribute("i") & "]")
                If Not y Is Nothing Then
                    y.ParentNode.RemoveChild(y)
                End If
            Next
            ' The same comma-wrapped filter is reused on @i to drop the sheet definitions under bk
            ' and their layout entries under cs.
            tmpStr = "[contains('," & toDeleteSheets & ",',concat(',',@i,','))]"
            xNodes = tpRoot.SelectNodes("WebContent/bk/sh" & tmpStr)
            For Each x In xNodes
                x.ParentNode.RemoveChild(x)
            Next
            xNodes = tpRoot.SelectNodes("WebContent/cs/cssh" & tmpStr)
            For Each x In xNodes
                x.ParentNode.RemoveChild(x)
            Next
        End If
    End Sub

    Private Sub makeRcXml_getCellNotInFld(ByVal arrV As ArrayList, ByVal sh As Integer)
        Dim shno As Integer
        Dim c As Integer
        Dim r As Integer
        Dim x As XmlElement
        Dim v As String
        Dim xNodes As XmlNodeList
        ' Selects layout cells marked fs=1 that are not flagged inf, and copies the current cell
        ' value from arrV into both their v and txt attributes.
        xNodes = moCsRoot.SelectNodes("cssh/c[(not(@inf) or @inf=0) and @fs=1 ]")
        For Each x In xNodes
            ' The parent cssh i is 1-based while arrV is 0-based, hence the minus one.
            shno = x.ParentNode.Attributes.GetNamedItem("i").InnerText - 1
            r = x.GetAttribute("r1")
            c = x.GetAttribute("c1")
            v = arrV.Item(shno)(r)(c).item("v")
            x.SetAttribute("v", v)
            x.SetAttribute("txt", v)
        Next
    End Sub

    ''' <summary>
    ''' Passes each child of moFcsAllRoot in turn to moCalculator.calFormatConditions. It does
    ''' nothing when the root is missing or has no children.
    ''' </summary>
    Private Sub calFormatConditions_All()
        Dim xFormatConditions As XmlElement
        Dim xFormatCondition As XmlElement
        Dim objFcs As ArrayList
        Dim xNodes As XmlNodeList
        xFormatConditions = moFcsAllRoot
        If xFormatConditions Is Nothing Then
            Exit Sub
        End If
        xNodes = xFormatConditions.ChildNodes
        If xNodes.Count = 0 Then
            Exit Sub
        End If
        objFcs = New ArrayList
        For Each xFormatCondition In xFormatConditions
            moCalculator.calFormatConditions(xFormatCondition)
        Next
    End Sub

    Private Sub case_getAutoPostbackCells()
        GetAutoPostbackCells()
        If mhAutoPostbackCells.Count > 0 Then
            setTdAtt_AutoChg()
        End If
    End Sub

    Public Sub GetAutoPostbackCells()
        ' Clearing first makes each call a full rebuild. The collector order matters because
        ' pushInHashTable ignores a flag-1 push for an existing key, so formulas must run before
        ' the other sources.
        mhAutoPostbackCells.Clear()
        getAutoChgByFormulors()
        getAutoChgByRule()
        getAutoChgByChart()
        getAutoChgByFmtCondition()
    End Sub

    Private Sub setTdAtt_AutoChg()
        Dim aI_sh As Integer
        Dim aI_row As Integer
        Dim aI_col As Integer
        Dim x As Object
        Dim hTemp As Hashtable
        If mhAutoPostbackCells.Count = 0 Then
            Exit Sub
        End If
        ' Keys carry a 1-based sheet number, so one is subtracted before indexing moArrV. A key
        ' that does not resolve to a cell is skipped by the empty Catch, and the loop goes on with
        ' the rest.
        For Each x In mhAutoPostbackCells
            PubWeb.parseId(x.key, aI_sh, aI_row, aI_col)
            aI_sh = aI_sh - 1
            Try
                hTemp = moArrV(aI_sh)(aI_row)(aI_col)
                PubWeb.appendProp(hTemp, "auto", x.value)
            Catch
            End Try
        Next
    End Sub

    Private Sub getAutoChgByFormulors()
        Dim lXCol As Integer
        Dim lXRow As Integer
        Dim lXRow0 As Integer
        Dim lXCol0 As Integer
        Dim lXRow1 As Integer
        Dim lXCol1 As Integer
        Dim x As XmlElement
        Dim pc As XmlElement
        Dim fm As XmlElement
        Dim lFmR1 As Integer
        Dim lFmC1 As Integer
        Dim lFmR2 As Integer
        Dim lFmC2 As Integer
        Dim sFmSheet As String
        Dim i As Integer
        Dim j As Integer
        Dim xNodes As XmlNodeList
        If moFsRoot Is Nothing Then
            Exit Sub
        End If
        xNodes = moFsRoot.ChildNodes
        If xNodes.Count = 0 Then
            Exit Sub
        End If
        ' Each pc is a parameter reference of a formula range (its parent rc). Every cell it can
        ' read is flagged with the default bit 1.
        xNodes = moFsRoot.SelectNodes("fm/rcs/rc/pc")
        For Each pc In xNodes
            fm = pc.ParentNode
            ' The branch is taken when the formula range spans several rows or columns. A missing
            ' r2 is compared as 0 and a missing c2 as c1, so neither counts as a span.
            If CLng(IIf(fm.HasAttribute("r2"), fm.GetAttribute("r2"), 0)) > CLng(fm.GetAttribute("r1")) _
            Or CLng(IIf(fm.HasAttribute("c2"), fm.GetAttribute("c2"), fm.GetAttribute("c1"))) > CLng(fm.GetAttribute("c1")) Then
                x = fm.ParentNode.ParentNode.SelectSingleNode("pas/pa[@i='" & pc.GetAttribute("i") & "']")
                With fm
                    lFmR1 = CInt(.GetAttribute("r1"))
                    lFmC1 = CInt(.GetAttribute("c1"))
                    lFmR2 = CInt(IIf(.HasAttribute("r2"), .GetAttribute("r2"), lFmR1))
                    lFmC2 = CInt(IIf(.HasAttribute("c2"), .GetAttribute("c2"), lFmC1))
                    sFmSheet = pc.GetAttribute("sh")
                    ' For a spanning formula range, the parameter range is recomputed for every
                    ' formula position by getParamsRng, which may shift relative references. For
                    ' example, rows 3 to 5 in one column give three getParamsRng calls, and their
                    ' results are merged into the table.
                    For lXRow = lFmR1 To lFmR2
                        For lXCol = lFmC1 To lFmC2
                            moCalculator.getParamsRng(fm, pc, lXRow, lXCol, lXRow0, lXCol0, lXRow1, lXCol1, False, False)
                            For i = lXRow0 To lXRow1
                                For j = lXCol0 To lXCol1
                                    pushInHashTable(sFmSheet, i, j)
                                Next
                            Next
                        Next
                    Next
                End With
            Else
                ' For a single-cell formula, the pc's own r1/c1 to r2/c2 rectangle is flagged; a
                ' missing r2 or c2 falls back to r1 or c1.
                With pc
                    lXRow0 = CInt(.GetAttribute("r1"))
                    lXCol0 = CInt(.GetAttribute("c1"))
                    lXRow1 = CInt(IIf(.HasAttribute("r2"), .GetAttribute("r2"), lXRow0))
                    lXCol1 = CInt(IIf(.HasAttribute("c2"), .GetAttribute("c2"), lXCol0))
                    sFmSheet = .GetAttribute("sh")
                End With
                For lXRow = lXRow0 To lXRow1
                    For lXCol = lXCol0 To lXCol1
                        pushInHashTable(sFmSheet, lXRow, lXCol)
                    Next
                Next
            End If
        Next
    End Sub

    Private Sub case_LockFormula()
        ' Reads moFsRoot.ChildNodes directly, so moFsRoot must be set before this runs.
        If moFsRoot.ChildNodes.Count = 0 Then
            Exit Sub
        End If
        Dim xFmCls As XmlElement
        Dim lXCol As Integer
        Dim lXRow As Integer
        Dim lXRow0 As Integer
        Dim lXCol0 As Integer
        Dim lXRow1 As Integer
        Dim lXCol1 As Integer
        Dim blCantEdit As Boolean
        Dim xFmClses As XmlNodeList
        Dim xFmClsLength As Integer
        Dim iFml As Integer
        xFmClses = moFsRoot.SelectNodes("fm/rcs/rc")
        xFmClsLength = xFmClses.Count
        blCantEdit = False
        For Each xFmCls In xFmClses
            ' The rc sh attribute is 1-based; moArrV is 0-based.
            iFml = xFmCls.GetAttribute("sh") - 1
            lXRow0 = xFmCls.GetAttribute("r1")
            lXCol0 = xFmCls.GetAttribute("c1")
            If Not xFmCls.Attributes.GetNamedItem("r2") Is Nothing Then
                lXRow1 = xFmCls.GetAttribute("r2")
            Else
                lXRow1 = lXRow0
            End If
            If Not xFmCls.Attributes.GetNamedItem("c2") Is Nothing Then
                lXCol1 = xFmCls.GetAttribute("c2")
            Else
                lXCol1 = lXCol0
            End If
            For lXRow = lXRow0 To lXRow1
                For lXCol = lXCol0 To lXCol1
                    blCantEdit = False
                    ' A cell with no style, or with a style value above cantEdit, is forced to
                    ' cantEdit. Cells whose style is already at or below cantEdit keep it.
                    If moArrV(iFml)(lXRow)(lXCol).Contains("s") Then
                        If moArrV(iFml)(lXRow)(lXCol).item("s") > ESCommon.editStyle.cantEdit Then
                            blCantEdit = True
                        End If
                    Else
                        blCantEdit = True
                    End If
                    If blCantEdit Then
                        PubWeb.appendProp(moArrV(iFml)(lXRow)(lXCol), "s", ESCommon.editStyle.cantEdit)
                        '赋值给s
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Records that a cell triggers postback, with boundType as a bit flag: 1 formula, 2 rule, 4
    ''' chart, 8 format condition.
    ''' </summary>
    Private Sub pushInHashTable(ByVal sSheet As String, ByVal r As Integer, ByVal c As Integer, Optional ByVal boundType As Integer = 1)
        Dim key As String
        Dim oldBoundType As Integer
        key = PubWeb.joinId(sSheet, r, c)
        oldBoundType = 0
        If mhAutoPostbackCells.ContainsKey(key) Then
            ' A repeat flag-1 push leaves the entry untouched. Other flags are ORed in: a cell
            ' first pushed as 1 and then as 2 holds 3, and a later chart push makes it 7.
            If boundType = 1 Then
                Exit Sub
            Else
                'rule,fml,chart 同时存在时，能继续保持有效
                oldBoundType = CInt(mhAutoPostbackCells(key) Or boundType)
                mhAutoPostbackCells(key) = oldBoundType
            End If
        Else
            mhAutoPostbackCells.Add(key, boundType)
        End If
    End Sub
    Private Sub getAutoChgByRule()
        Dim lXCol As Integer
        Dim lXRow As Integer
        Dim lXRow0 As Integer
        Dim lXCol0 As Integer
        Dim lXRow1 As Integer
        Dim lXCol1 As Integer
        Dim x As XmlElement
        Dim xNodes As XmlNodeList
        Dim sheetNo As Integer
        Dim rules As String
        Dim r As Integer
        Dim c As Integer
        ' Takes each rule-bearing f node under a t element and flags every cell it covers with bit
        ' 2.
        xNodes = moTsNode.SelectNodes("t/f[@rules!='']")
        For Each x In xNodes
            sheetNo = x.GetAttribute("sh")
            rules = x.GetAttribute("rules")
            lXRow0 = CInt(x.GetAttribute("r1"))
            lXCol0 = CInt(x.GetAttribute("c1"))
            lXRow1 = lXRow0
            lXCol1 = lXCol0
            ' The parent's s gives the shape. 2 extends rows to r2, 3 extends columns to c2, and 4
            ' picks by hm: 0 means both, 1 rows, 2 columns. Any other value leaves one cell.
            Select Case CType(x.ParentNode, Xml.XmlElement).GetAttribute("s")
                ' Shape 1 is listed explicitly but keeps the single cell r1/c1. For example, s=4
                ' with hm=1 and r1=2, r2=4 flags rows 2 to 4 in column c1.
                Case 1
                Case 2
                    lXRow1 = CInt(x.GetAttribute("r2"))
                Case 3
                    lXCol1 = CInt(x.GetAttribute("c2"))
                Case 4
                    Select Case x.GetAttribute("hm")
                        Case 0
                            lXRow1 = CInt(x.GetAttribute("r2"))
                            lXCol1 = CInt(x.GetAttribute("c2"))
                        Case 1
                            lXRow1 = CInt(x.GetAttribute("r2"))
                        Case 2
                            lXCol1 = CInt(x.GetAttribute("c2"))
                    End Select
            End Select
            For r = lXRow0 To lXRow1
                For c = lXCol0 To lXCol1
                    pushInHashTable(sheetNo, r, c, 2)
                Next
            Next
        Next
    End Sub

    Private Sub getAutoChgByChart()
        Dim lXCol As Integer
        Dim lXRow As Integer
        Dim lXRow0 As Integer
        Dim lXCol0 As Integer
        Dim lXRow1 As Integer
        Dim lXCol1 As Integer
        Dim x As XmlElement
        Dim xNodes As XmlNodeList
        Dim lFmSheet As String
        If moChartsRoot Is Nothing Then
            Exit Sub
        End If
        xNodes = moChartsRoot.ChildNodes
        If xNodes.Count = 0 Then
            Exit Sub
        End If

        ' Chart series captions of type 0 are single cells at r1/c1, flagged with bit 4.
        xNodes = moChartsRoot.SelectNodes("chart/datasource/series/caption[@type=0]")
        For Each x In xNodes
            lFmSheet = x.Attributes("sheet").Value
            lXRow0 = x.GetAttribute("r1")
            lXCol0 = x.GetAttribute("c1")
            pushInHashTable(lFmSheet, lXRow0, lXCol0, 4)
        Next
        ' Any item of type 0 at any depth under the charts root is a full r1..r2 by c1..c2 range;
        ' all four bounds are read with no defaults.
        xNodes = moChartsRoot.SelectNodes(".//item[@type=0]")
        For Each x In xNodes
            lFmSheet = x.Attributes("sheet").Value
            lXRow0 = x.GetAttribute("r1")
            lXCol0 = x.GetAttribute("c1")
            lXRow1 = x.GetAttribute("r2")
            lXCol1 = x.GetAttribute("c2")
            For lXRow = lXRow0 To lXRow1
                For lXCol = lXCol0 To lXCol1
                    pushInHashTable(lFmSheet, lXRow, lXCol, 4)
                Next
            Next
        Next
    End Sub

    Private Sub getAutoChgByFmtCondition()
        Dim lXCol As Integer
        Dim lXRow As Integer
        Dim lXRow0 As Integer
        Dim lXCol0 As Integer
        Dim lXRow1 As Integer
        Dim lXCol1 As Integer
        Dim pc As XmlElement
        Dim rng As XmlElement
        Dim lFmR1 As Integer
        Dim lFmC1 As Integer
        Dim lFmR2 As Integer
        Dim lFmC2 As Integer
        Dim sFmSheet As String
        Dim i As Integer
        Dim j As Integer
        Dim objFcs As XmlElement
        Dim xNodes As XmlNodeList
        objFcs = moFcsAllRoot
        If objFcs Is Nothing Then
            Exit Sub
        End If
        xNodes = objFcs.ChildNodes
        If xNodes.Count = 0 Then
            Exit Sub
        End If

        ' First pass: every fcs range that has at least one fc sibling is flagged whole with bit
        ' 8, because its own cells are the ones being formatted.
        xNodes = objFcs.SelectNodes("fcs/rng[../fc]")
        For Each rng In xNodes
            sFmSheet = rng.Attributes("sh").Value
            lFmR1 = rng.GetAttribute("r1")
            lFmC1 = rng.GetAttribute("c1")
            lFmR2 = rng.GetAttribute("r2")
            lFmC2 = rng.GetAttribute("c2")
            For i = lFmR1 To lFmR2
                For j = lFmC1 To lFmC2
                    pushInHashTable(sFmSheet, i, j, 8)
                Next
            Next
        Next

        ' Second pass: parameter cells of the conditions. The owning rng is found three levels
        ' above each pc, wherever the pc sits.
        xNodes = objFcs.GetElementsByTagName("pc")
        For Each pc In xNodes
            rng = pc.ParentNode.ParentNode.ParentNode.SelectSingleNode("rng")
            sFmSheet = pc.Attributes("sh").Value
            ' For a multi-cell rng, the parameter range is recomputed for each cell of the rng, as
            ' in the formula case. Otherwise the pc rectangle is used as written and must carry
            ' all of r1, c1, r2 and c2.
            If CLng(rng.GetAttribute("r2")) > CLng(rng.GetAttribute("r1")) _
            Or CLng(rng.GetAttribute("c2")) > CLng(rng.GetAttribute("c1")) Then
                lFmR1 = CInt(rng.GetAttribute("r1"))
                lFmC1 = CInt(rng.GetAttribute("c1"))
                lFmR2 = CInt(rng.GetAttribute("r2"))
                lFmC2 = CInt(rng.GetAttribute("c2"))
                For lXRow = lFmR1 To lFmR2
                    For lXCol = lFmC1 To lFmC2
                        moCalculator.getParamsRng(rng, pc, lXRow, lXCol, lXRow0, lXCol0, lXRow1, lXCol1, False, False)
                        For i = lXRow0 To lXRow1
                            For j = lXCol0 To lXCol1
                                pushInHashTable(sFmSheet, i, j, 8)
                            Next
                        Next
                    Next
                Next
            Else
                lFmR1 = CInt(pc.GetAttribute("r1"))
                lFmC1 = CInt(pc.GetAttribute("c1"))
                lFmR2 = CInt(pc.GetAttribute("r2"))
                lFmC2 = CInt(pc.GetAttribute("c2"))
                For i = lFmR1 To lFmR2
                    For j = lFmC1 To lFmC2
                        pushInHashTable(sFmSheet, i, j, 8)
                    Next
                Next
            End If
        Next
    End Sub
End Class
