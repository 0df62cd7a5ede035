' Builds per-cell metadata for a workbook held in `moArrV`, whose nested ArrayLists of Hashtables
' are indexed by sheet, row and column, together with XML trees for sheets, formulas, rules and
' charts. `GetAutoPostbackCells` clears `mhAutoPostbackCells` and refills it from formulas, rules,
' charts and format conditions. Each cell key maps to bit flags merged by `pushInHashTable`: 1 for
' formulas, 2 for rules and 4 for charts. `case_getAutoPostbackCells` then writes those flags onto
' the cached cells as "auto". Other routines lock cells inside formula ranges, strip unprinted or
' hidden sheets from print XML, validate typed values and copy values into cs nodes.
Option Strict Off
Imports System.Xml
Imports Microsoft.Web.UI.WebControls
Imports System.Drawing
Imports System.Web
Imports System.Runtime.InteropServices
Imports System.Security.Permissions

Partial Public Class BaseBook

#Region " 一些基础变量定义 "

#End Region

#Region "关于格式化输出"
    ''' <summary>
    ''' Cells whose "s" style is below `cantEdit` are skipped. Other cells get their source, a
    ''' 1-based sheet number and an inclusive row/column range. The range is widened by
    ''' `rowSpan`/`colSpan`: r=5 with `rowSpan`=3 gives r1=5 and r2=7.
    ''' </summary>
    Private Sub SetShapeInfoForPrint(ByVal vNode As XmlElement, ByVal sh As Integer, ByVal r As Long, ByVal c As Long)

        ' The cell Hashtable must exist and carry an "s" entry, since the style comparison below
        ' reads it directly.
        Dim hRc As Hashtable = CType(ArrV(sh)(r)(c), Hashtable)
        Debug.Assert(Not hRc Is Nothing)
        Debug.Assert(hRc.ContainsKey("s"))
        If hRc("s") < editStyle.cantEdit Then
            '编辑区才有
            Return
        End If
        With vNode
            .SetAttribute("src", CStr(hRc("src")))
            .SetAttribute("sh", CStr(sh + 1))
            .SetAttribute("r1", CStr(r))
            .SetAttribute("c1", CStr(c))
            If hRc.ContainsKey("rowSpan") Then
                .SetAttribute("r2", CStr(r + hRc("rowSpan") - 1))
            Else
                .SetAttribute("r2", CStr(r))
            End If
            If hRc.ContainsKey("colSpan") Then
                .SetAttribute("c2", CStr(c + hRc("colSpan") - 1))
            Else
                .SetAttribute("c2", CStr(c))
            End If
        End With


    End Sub


    ''' <summary>
    ''' 获取数值的显示字符
    ''' </summary>
    ''' <param name="arrV"></param>
    ''' <param name="sheetNo"></param>
    ''' <param name="r"></param>
    ''' <param name="c"></param>
    ''' <param name="hasError">是否有验证错误</param>
    ''' <param name="errSheetno">第一个有错误的sheet</param>
    ''' <param name="errSpec"></param>
    ''' <param name="needChkDataType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getValForXml(ByVal arrV As ArrayList, ByVal sheetNo As Integer, ByVal r As Integer, ByVal c As Integer, _
        ByRef hasError As Boolean, ByRef errSheetno As Integer, ByRef errSpec As ArrayList, _
        Optional ByVal needChkDataType As Boolean = False, Optional ByVal bt As Integer = 0) As String

        ' The raw text under key "v" is the value returned. Validation below never alters or
        ' blanks it.
        Dim val As String = CStr(CType(arrV(sheetNo)(r)(c), Hashtable).Item("v"))

        ' For numeric-bound cells, a value strictly between 0 and 1 is reformatted through
        ' `Format` with an empty format string. Zero, one and values outside that range keep their
        ' text.
        If bt = 1 Then
            If IsNumeric(val) Then
                If CDbl(val) > 0 And CDbl(val) < 1 Then '消除0.9999999999999999
                    val = Format(CDbl(val), "")
                End If

            End If

        End If

        ' Blank values pass any type check. Only bound type 1 (numeric, error code "#") and bound
        ' type 3 (date, error code "d") are validated, and other bound types are never flagged.
        If needChkDataType Then
            Dim dtError As String = ""

            '如果是空，不管任何类型的都 dtError=""
            If val.Trim <> "" Then
                Select Case bt
                    Case 1
                        If Not IsNumeric(val) Then
                            dtError = "#" '"非法的数值"
                        End If
                    Case 3
                        If Not IsDate(val) Then
                            dtError = "d" '"非法的日期"
                        End If
                End Select

                If dtError <> "" Then
                    ' `hasError` and `errSheetno` are `ByRef` and shared across calls, so
                    ' `errSheetno` keeps the sheet of the first error only. The caller must start
                    ' with `hasError` False.
                    If Not hasError Then
                        hasError = True
                        errSheetno = sheetNo
                    End If
                    ' Every failing cell is appended to `errSpec` as a Hashtable of sheet, row,
                    ' column and error code. `errSpec` must therefore be a live list whenever
                    ' `needChkDataType` is True.
                    Dim oERow As New Hashtable
                    oERow.Add("t", sheetNo)
                    oERow.Add("r", r)
                    oERow.Add("c", c)
                    oERow.Add("err", dtError)
                    errSpec.Add(oERow)

                End If

            End If


        End If

        Return val

    End Function

    ''' <summary>
    ''' Collects the sheet indexes to drop into a comma-separated list, then deletes matching nodes
    ''' from both `tpRoot` and `DNode`. When `sh` is -1, only hidden sheets are dropped. Otherwise
    ''' every sheet whose "i" differs from `sh` is dropped as well.
    ''' </summary>
    Private Sub print_cutSheet(ByRef tpRoot As XmlElement, ByRef DNode As XmlElement, ByVal sh As Integer)
        Dim sAddNoPrint As String = ""

        If sh > -1 Then
            '单sheet print 2006.11.6
            Dim nl1 As XmlNodeList = tpRoot.SelectNodes("WebContent/bk/sh[@i!=" & sh & "]")
            If nl1.Count > 0 Then
                Dim oNode As XmlElement
                For Each oNode In nl1
                    f_appItemToList(oNode.GetAttribute("i"), sAddNoPrint, ",")
                Next
            End If
        End If


        '删除隐藏的sheet 2006.11.13
        Dim nl As XmlNodeList = tpRoot.SelectNodes("WebContent/bk/sh[@hide=1]")
        If nl.Count > 0 Then
            Dim oNode As XmlElement
            For Each oNode In nl
                f_appItemToList(oNode.GetAttribute("i"), sAddNoPrint, ",")
            Next
        End If


        If sAddNoPrint <> "" Then
            ' Wrapping the list and each attribute value in commas makes `contains` match whole
            ' items. A list of "11" becomes ",11,", which contains ",11," but not ",1,", so sheet
            ' 1 is kept.
            Dim s1 As String = "[contains('," & sAddNoPrint & ",',concat(',',@sh,','))]"
            Dim s2 As String = "[contains('," & sAddNoPrint & ",',concat(',',@i,','))]"
            Dim x As XmlElement
            Dim ox As XmlElement

            '2006.11.6 改为从还没删除sheet前的tpRoot中取值，相应函数参数要从dRoot改为tpRoot
            Dim nls As XmlNodeList = tpRoot.SelectNodes("ts/t" & s1)

            ' Each matching t node is removed from `tpRoot`, and any t node with the same "i"
            ' under `DNode` is removed too, so the two trees stay in step.
            For Each x In nls
                x.ParentNode.RemoveChild(x)
                ox = DNode.SelectSingleNode("t[@i=" & x.GetAttribute("i") & "]")
                If Not ox Is Nothing Then
                    ox.ParentNode.RemoveChild(ox)
                End If
            Next

            ' Sheet content nodes and their cs counterparts are keyed by "i" rather than "sh",
            ' hence the second predicate.
            nls = tpRoot.SelectNodes("WebContent/bk/sh" & s2)
            For Each x In nls
                x.ParentNode.RemoveChild(x)
            Next
            nls = tpRoot.SelectNodes("WebContent/cs/cssh" & s2)
            For Each x In nls
                x.ParentNode.RemoveChild(x)
            Next
        End If

    End Sub



#End Region

#Region "计算公式"
    ''' <summary>
    ''' Only cs cells that are outside a field ("inf" absent or 0) and flagged `fs`=1 are handled.
    ''' Each gets its current value copied into both "v" and "txt".
    ''' </summary>
    Private Sub makeRcXml_getCellNotInFld(ByVal arrV As ArrayList, ByVal sh As Integer)

        '2006.12.1 cs也要处理，所以将格式处理过程移至makeFsXml
        Dim nl2 As XmlNodeList = moCsRoot.SelectNodes("cssh/c[(not(@inf) or @inf=0) and @fs=1 ]")
        Dim sheetNo As Integer, sr As Integer, sc As Integer
        For Each x As XmlElement In nl2
            ' The parent's "i" attribute is 1-based while `arrV` is 0-based, hence the
            ' subtraction.
            sheetNo = CInt(x.ParentNode.Attributes.GetNamedItem("i").InnerText - 1)
            sr = CInt(x.GetAttribute("r1"))
            sc = CInt(x.GetAttribute("c1"))
            Dim val As String = arrV(sheetNo)(sr)(sc).item("v")
            x.SetAttribute("v", val)
            x.SetAttribute("txt", val)

        Next
    End Sub


#End Region

#Region "计算格式化条件全部"

    ''' <summary>
    ''' Runs the calculator's format-condition evaluation once per child of `moFcsAllRoot`, with no
    ''' target node and zero offsets. It does nothing when that root is missing or empty.
    ''' </summary>
    Private Sub calFormatConditions_All()
        Dim fc As XmlElement = moFcsAllRoot
        If fc Is Nothing OrElse fc.ChildNodes.Count = 0 Then Exit Sub
        Dim rcs As ArrayList = New ArrayList
        Dim rc As XmlElement
        For Each rc In fc
            moCalculator.calFormatConditions(rc, Nothing, 0, 0)
        Next

    End Sub
#End Region

    ''' <summary>
    ''' Flags are written onto cells only when at least one auto-postback cell was found.
    ''' </summary>
    Private Sub case_getAutoPostbackCells()

        GetAutoPostbackCells()
        If mhAutoPostbackCells.Count > 0 Then
            setTdAtt_AutoChg()
        End If
    End Sub

    ''' <summary>
    ''' 获取自动回发的单元格
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GetAutoPostbackCells()
        ' Clearing first keeps flags from an earlier pass from leaking into this one. Formulas are
        ' collected before rules and charts, so later pushes OR their bits onto the formula flag.
        mhAutoPostbackCells.Clear()
        Me.getAutoChgByFormulors()
        Me.getAutoChgByRule()

        getAutoChgByChart()
        getAutoChgByFmtCondition()
    End Sub

    ''' <summary>
    ''' Keys are split back into sheet, row and column. The sheet part is 1-based, so it is
    ''' decremented before indexing `moArrV`.
    ''' </summary>
    Private Sub setTdAtt_AutoChg()
        If mhAutoPostbackCells.Count = 0 Then Exit Sub

        Dim dic As IDictionaryEnumerator = mhAutoPostbackCells.GetEnumerator
        Dim d As Object
        Dim sh As Integer, r As Integer, c As Integer
        Dim oCacheTd As Hashtable
        While dic.MoveNext
            d = dic.Current
            parseId(d.key, sh, r, c)
            sh -= 1
            ' Any key that does not resolve to a cached cell is passed over silently, leaving the
            ' other cells' "auto" flags in place.
            Try
                oCacheTd = moArrV(sh)(r)(c)
                appendProp(oCacheTd, "auto", d.value)  '2008.4.8
            Catch
            End Try
        End While
    End Sub

    ''' <summary>
    ''' The selected nodes are the pc children of each formula rc, and the variable `pc` holds that
    ''' parent rc. For a multi-cell rc, the referenced range is recomputed per target cell by
    ''' `getParamsRng`. For a single cell, the pc's own r1..r2, c1..c2 range is used. Every
    ''' referenced cell is pushed with flag 1.
    ''' </summary>
    Private Sub getAutoChgByFormulors()
        If moFsRoot Is Nothing OrElse moFsRoot.ChildNodes.Count = 0 Then Exit Sub
        Dim nls As XmlNodeList = moFsRoot.SelectNodes("fm/rcs/rc/pc")
        Dim rcFc As XmlElement
        Dim pc As XmlElement
        Dim r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer
        Dim pa As XmlElement
        Dim hm As Integer, lm As Integer '模表 左 上 右 下
        Dim rm As Integer, bm As Integer

        Dim sSheet As String
        ' A missing rc "r2" counts as 0, while a missing "c2" falls back to "c1". An rc spanning
        ' B4:B6 (r1=4, r2=6) therefore takes the per-cell branch, because 6 > 4.
        For Each pa In nls
            pc = pa.ParentNode

            '因为如 = sum(a4:j4) ，a4也属于公式范围，
            If CLng(IIf(pc.HasAttribute("r2"), pc.GetAttribute("r2"), 0)) > CLng(pc.GetAttribute("r1")) Or _
                CLng(IIf(pc.HasAttribute("c2"), pc.GetAttribute("c2"), pc.GetAttribute("c1"))) > CLng(pc.GetAttribute("c1")) Then
                rcFc = pc.ParentNode.ParentNode.SelectSingleNode("pas/pa[@i='" & pa.GetAttribute("i") & "']")
                '遍历区间内的每个单元, pc是区间, rcFc是目的公式
                With pc
                    r1 = CInt(.GetAttribute("r1"))
                    c1 = CInt(.GetAttribute("c1"))
                    r2 = CInt(IIf(.HasAttribute("r2") = True, .GetAttribute("r2"), .GetAttribute("r1")))
                    c2 = CInt(IIf(.HasAttribute("c2") = True, .GetAttribute("c2"), .GetAttribute("c1")))
                End With
                sSheet = pa.GetAttribute("sh")

                For r As Integer = r1 To r2
                    For c As Integer = c1 To c2
                        moCalculator.getParamsRng(pc, pa, r, c, hm, rm, lm, bm, False, False)
                        ' `hm..lm` is the row span and `rm..bm` is the column span returned by
                        ' `getParamsRng`, matching how the else branch fills them from r1/r2 and
                        ' c1/c2.
                        For h As Integer = hm To lm
                            For r_ As Integer = rm To bm
                                pushInHashTable(sSheet, h, r_, 1)
                            Next
                        Next
                    Next
                Next

            Else
                With pa
                    hm = CInt(.GetAttribute("r1"))
                    rm = CInt(.GetAttribute("c1"))
                    lm = CInt(IIf(.HasAttribute("r2"), .GetAttribute("r2"), .GetAttribute("r1")))
                    bm = CInt(IIf(.HasAttribute("c2"), .GetAttribute("c2"), .GetAttribute("c1")))
                    sSheet = .GetAttribute("sh")
                End With
                For h As Integer = hm To lm
                    For r As Integer = rm To bm
                        pushInHashTable(sSheet, h, r, 1)
                    Next
                Next

            End If
        Next
    End Sub

    ''' <summary>
    ''' For each formula rc, every cell in its r1..r2, c1..c2 range is set to `cantEdit` when it has
    ''' no "s" or its style is above `cantEdit`. Cells already at or below `cantEdit` are left
    ''' unchanged. The rc "sh" is 1-based.
    ''' </summary>
    Private Sub case_LockFormula()
        If moFsRoot.ChildNodes.Count = 0 Then Exit Sub
        Dim nls As XmlNodeList
        Dim rc As XmlElement
        Dim sh As Integer, r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer
        Dim cnt As Integer

        Dim hasOne As Boolean
        nls = moFsRoot.SelectNodes("fm/rcs/rc")
        '可能有多个行政区
        cnt = nls.Count

        '对每个公式
        hasOne = False
        For Each rc In nls
            sh = CInt(rc.GetAttribute("sh") - 1)

            r1 = CInt(rc.GetAttribute("r1"))
            c1 = CInt(rc.GetAttribute("c1"))
            If Not rc.Attributes.GetNamedItem("r2") Is Nothing Then
                r2 = CInt(rc.GetAttribute("r2"))
            Else
                r2 = r1
            End If
            If Not rc.Attributes.GetNamedItem("c2") Is Nothing Then
                c2 = CInt(rc.GetAttribute("c2"))
            Else
                c2 = c1
            End If

            For r As Integer = r1 To r2
                For c As Integer = c1 To c2
                    hasOne = False
                    '对每个单元格
                    If moArrV(sh)(r)(c).Contains("s") Then
                        If moArrV(sh)(r)(c).item("s") > editStyle.cantEdit Then
                            hasOne = True   '该行政区有编辑区
                        End If

                    Else
                        hasOne = True

                    End If
                    If hasOne Then
                        '  若有编辑区 则加锁计算
                        appendProp(moArrV(sh)(r)(c), "s", editStyle.cantEdit)

                    End If


                Next
            Next
        Next

    End Sub


#Region "自动回发和闪动"

    ''' <summary>
    ''' 在集合中添加一个可能 自动改变的单元格
    ''' </summary>
    ''' <param name="sSheet"></param>
    ''' <param name="r"></param>
    ''' <param name="c"></param>
    ''' <remarks></remarks>
    Private Sub pushInHashTable(ByVal sSheet As String, ByVal r As Integer, ByVal c As Integer, Optional ByVal boundType As Integer = 1)
        ' Flags merge by bitwise Or. Absent id with 2 stores 2. Stored 1 plus 2 becomes 3, and
        ' stored 2 plus 4 becomes 6. A push with `boundType` 1 onto an existing id returns at
        ' once, so stored 2 plus 1 stays 2.
        Dim id As String = joinId(sSheet, r, c)
        Dim bt As Integer = 0
        If mhAutoPostbackCells.ContainsKey(id) Then
            If boundType = 1 Then Exit Sub '自动回发优先级高，不需再加入bt值

            bt = mhAutoPostbackCells.Item(id) Or boundType
            mhAutoPostbackCells.Item(id) = bt
        Else
            mhAutoPostbackCells.Add(id, boundType)
        End If
    End Sub


#Region "规则部分"
    ''' <summary>
    ''' Every f node with non-empty rules is pushed with flag 2 over a range chosen by its parent
    ''' t's "s". Mode 1 is the single cell, 2 extends to r2 and 3 extends to c2. Mode 4 uses "hm": 0
    ''' extends both r2 and c2, 1 only r2 and 2 only c2.
    ''' </summary>
    Private Sub getAutoChgByRule()

        Dim nls As XmlNodeList = moTsNode.SelectNodes("t/f[@rules!='']")
        Dim i As Integer, h As Integer, r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer
        Dim f As XmlElement
        Dim sSheet As Integer
        Dim sRules As String
        For Each f In nls
            ' The f node's "sh" is used as is for the key, unlike the formula and cell-array paths
            ' that adjust it by one.
            sSheet = CInt(f.GetAttribute("sh")) 'sh不用加1
            sRules = f.GetAttribute("rules")
            r1 = CInt(f.GetAttribute("r1"))
            c1 = CInt(f.GetAttribute("c1"))
            r2 = r1
            c2 = c1
            '获取区域
            Select Case CType(CType(f.ParentNode, XmlElement).GetAttribute("s"), String)
                Case 1  'left:1
                Case 2 'top:2
                    r2 = CInt(f.GetAttribute("r2"))
                Case 3
                    c2 = CInt(f.GetAttribute("c2")) 'right:3
                Case 4 'vh
                    Dim vh As String = f.GetAttribute("hm") '0:四边 1:上~下 2:左~右
                    If vh = "0" Then
                        r2 = CInt(f.GetAttribute("r2"))
                        c2 = CInt(f.GetAttribute("c2"))
                    ElseIf vh = "1" Then
                        r2 = CInt(f.GetAttribute("r2"))
                    ElseIf vh = "2" Then
                        c2 = CInt(f.GetAttribute("c2"))
                    End If
                Case Else
            End Select


            For h = r1 To r2
                For i = c1 To c2
                    pushInHashTable(sSheet, h, i, 2)
                Next
            Next
        Next
    End Sub
#End Region


#Region "图表部分"

#Region "如果系列时用单元格则系列名改变导致系列改变,图例改变 例如柱形图"


    ''' <summary>
    ''' Series captions of type 0 push their single r1/c1 cell with flag 4. Every type-0 item
    ''' anywhere under the charts root pushes its full r1..r2, c1..c2 block, so those items must
    ''' carry all four attributes.
    ''' </summary>
    Private Sub getAutoChgByChart()
        If moChartsRoot Is Nothing OrElse moChartsRoot.ChildNodes.Count = 0 Then Exit Sub
        Dim nls As XmlNodeList
        Dim axis_series As XmlElement

        Dim sSheet As String
        Dim r1 As Integer, c1 As Integer
        nls = moChartsRoot.SelectNodes("chart/datasource/series/caption[@type=0]")
        For Each axis_series In nls
            sSheet = axis_series.Attributes("sheet").Value

            r1 = CInt(axis_series.GetAttribute("r1"))
            c1 = CInt(axis_series.GetAttribute("c1"))
            pushInHashTable(sSheet, r1, c1, 4)
        Next

        '-----3 图表分类轴自动改变------
        '坐标轴的类型——为单元格 ,系列名称为单元格的和id没有，名称也没有了
        nls = moChartsRoot.SelectNodes(".//item[@type=0]")
        Dim r2, c2 As Integer
        For Each axis_series In nls
            sSheet = axis_series.Attributes("sheet").Value
            r1 = CInt(axis_series.GetAttribute("r1"))
            c1 = CInt(axis_series.GetAttribute("c1"))
            r2 = CInt(axis_series.GetAttribute("r2"))
            c2 = CInt(axis_series.GetAttribute("c2"))

            For h As Integer = r1 To r2
                For i As Integer = c1 To c2
                    pushInHashTable(sSheet, h, i, 4)
                Next
            Next
        Next
    End Sub


#End Region

#End Region
#End Region

End Class
