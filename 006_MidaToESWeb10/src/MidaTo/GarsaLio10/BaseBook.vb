' Removes a block of rows or columns from a sheet by rewriting coordinate attributes across
' several XML trees held in the class's shared root fields. delRc_procTp shrinks the triggering t
' node and shifts or shortens the other t nodes and their f children itself. It also lowers the
' sheet's row or column total and deletes single-cell style entries inside the block. It then
' hands lock areas, sizes, styles, rc, pc and rng nodes to delRc_procNode in three groups: ranges
' spanning the base (up), ranges starting inside the block (middle) and ranges lying after it
' (down). Print properties arrive as an XML string, are edited by delRc_print with the same
' grouping and are written back through the ByRef argument, after which loadRoot is called with
' the updated moTpRoot.
Option Strict Off
Option Explicit On

Imports MidaTo.ESWeb10
Imports System.Xml
Imports ESCal10
Imports ESSa11


Namespace Global.MidaTo.GarsaLio10

Partial Public Class BaseBook

	'Vars except for functions
	
    Public moTpRoot As XmlElement
    ''' <summary>
    ''' Holds fm/rcs/rc ranges and their pc children; delRc_procTp skips it when Nothing.
    ''' </summary>
    Public moFsRoot As XmlElement
    ''' <summary>
    ''' Holds one cssh element per sheet, matched on i; delRc_procTp uses its lookup result without
    ''' a check, so the edited sheet needs one.
    ''' </summary>
    Public moCsRoot As XmlElement
    ''' <summary>
    ''' Holds fcs/rng ranges and fcs/fc/fm/pc entries; skipped when Nothing.
    ''' </summary>
    Public moFcsAllRoot As XmlElement
    ''' <summary>
    ''' Holds sh/cell lock areas, filtered by the sheet id on the parent sh element; skipped when
    ''' Nothing.
    ''' </summary>
    Public moLockAreaRoot As XmlElement

#Region "delRc Section"

    ''' <summary>
    ''' insertAt picks the axis, "r" or "c", and every coordinate is read from attributes named
    ''' insertAt plus 1 (start) or 2 (end). lBaseRc is the first removed index and lDelNumOnTp the
    ''' count, so base 5 with count 3 removes 5 through 7. Values are parsed with CDbl and spliced
    ''' unquoted into XPath text, so the sheet id and coordinates are expected to be numeric
    ''' strings.
    ''' </summary>
    Private Sub delRc_procTp(ByVal insertAt As String, ByRef tNode As XmlElement, ByVal lBaseRc As Integer, ByVal lDelNumOnTp As Integer, Optional ByRef printProp As String = "")
        '此function删除行列类型的节点，根据其节点表面的坐标，具体的删除工作，

        Dim sShId As String
        Dim beinsName As Integer
        Dim mybeinîtRoot As XmlElement
        Dim getvisNodemyNode As Object
        Dim pfsNode As XmlElement
        Dim getvissNoderow As XmlNodeList
        Dim fNde As XmlElement
        Dim notid As String

        ' The sheet id from the triggering node scopes every later query to that one sheet.
        sShId = tNode.GetAttribute("sh")
        ''''' Handle Rc-Prop insertAt r/c will be handled later use delRc_print => delRc_procNode ''''

        beinsName = 2
        ' Children whose hm equals 2 on a row delete, or 1 on a column delete, are left out of the
        ' end-shrink below.
        If insertAt = "c" Then
            beinsName = 1
        End If

        ' The triggering node shrinks from its end only, so r1=3, r2=9 with 3 rows removed becomes
        ' r2=6; no minimum span is enforced here, unlike the spanning nodes below.
        tNode.SetAttribute(insertAt & "2", CStr(CDbl(tNode.GetAttribute(insertAt & "2")) - lDelNumOnTp))
        '软2, 减去其插入行列数
        For Each fNde In tNode.ChildNodes
            If CDbl(fNde.GetAttribute("hm")) = beinsName Then Continue For
            fNde.SetAttribute(insertAt & "2", CStr(CDbl(fNde.GetAttribute(insertAt & "2")) - lDelNumOnTp))
            '如果该公式节点[hm]属性不等于beinsName (中心或者另一个轴)，则公式的软2坐标值减去lDelNumOnTp
        Next

        ' The triggering node's own i is excluded from every query below so it is not shifted a
        ' second time.
        notid = tNode.GetAttribute("i")

        ' Other t nodes on the same sheet that begin past the block move up by the full count on
        ' both ends. With base 5 and count 3 the filter is r1>=8, so r1=10, r2=12 becomes 7, 9;
        ' nodes ending before the base are never selected.
        getvissNoderow = moTpRoot.SelectNodes("ts/t[@i!='" & notid & "' and @sh=" & sShId & " and @" & insertAt & "1>=" & lBaseRc + lDelNumOnTp & "]")
        '所有的坐标[r1>=删除行列的下一个,的Prop]软高，软，公式，中心边界。
        For Each fNde In getvissNoderow
            fNde.SetAttribute(insertAt & "1", CStr(CDbl(fNde.GetAttribute(insertAt & "1")) - lDelNumOnTp))
            fNde.SetAttribute(insertAt & "2", CStr(CDbl(fNde.GetAttribute(insertAt & "2")) - lDelNumOnTp))
        Next
        '上面的处理了新的table中的所有（软高，软，公式，中心边界）r1>=删除的下一个,r2轴>=删除的下一个坐标.


        getvissNoderow = moTpRoot.SelectNodes("ts/t[@i!='" & notid & "' and @sh=" & sShId & " and (@" & insertAt & "1<=" & lBaseRc & " and @" & insertAt & "2>=" & lBaseRc & ")]")
        '所有的坐标[r1<]要删除的行,[r2>]要删除的行,处理(软高，软，公式，中心边界).
        For Each fNde In getvissNoderow
            ' A range that starts at or before the base and ends at or after it loses the deleted
            ' count from its end. If the span then drops under 2, the end is reset to start + 1.
            ' Example: r1=5, r2=6, deleting 3 at 5 gives r2=3, which is then reset to 6.
            fNde.SetAttribute(insertAt & "2", CStr(CDbl(fNde.GetAttribute(insertAt & "2")) - lDelNumOnTp))
            If CDbl(fNde.GetAttribute(insertAt & "2")) - CDbl(fNde.GetAttribute(insertAt & "1")) + 1 < 2 Then
                fNde.SetAttribute(insertAt & "2", CStr(CDbl(fNde.GetAttribute(insertAt & "1")) + 1))
            End If
        Next
        '上处理了包含要删除的行的(软高，软，公式，中心边界)轴的坐标.

        getvissNoderow = moTpRoot.SelectNodes("ts/t/f[../@i!='" & notid & "' and @sh=" & sShId & " and @" & insertAt & "1>=" & lBaseRc + lDelNumOnTp & "]")
        '所有t下的坐标[r1>=删除行列的下一个,的Prop]软高，软，公式，中心边界。
        For Each fNde In getvissNoderow
            fNde.SetAttribute(insertAt & "1", CStr(CDbl(fNde.GetAttribute(insertAt & "1")) - lDelNumOnTp))
            fNde.SetAttribute(insertAt & "2", CStr(CDbl(fNde.GetAttribute(insertAt & "2")) - lDelNumOnTp))
        Next

        ' Spanning f children shrink like the spanning t nodes above, again kept at a span of at
        ' least two.
        getvissNoderow = moTpRoot.SelectNodes("ts/t/f[../@i!='" & notid & "' and @sh=" & sShId & " and (@" & insertAt & "1<=" & lBaseRc & " and @" & insertAt & "2>=" & lBaseRc & ")]")
        '所有t下行坐标[r1<]要删除的行,[r2>]要删除的行,处理(软高，软，公式，中心边界).

        For Each fNde In getvissNoderow
            fNde.SetAttribute(insertAt & "2", CStr(CDbl(fNde.GetAttribute(insertAt & "2")) - lDelNumOnTp))
            If CDbl(fNde.GetAttribute(insertAt & "2")) - CDbl(fNde.GetAttribute(insertAt & "1")) + 1 < 2 Then
                fNde.SetAttribute(insertAt & "2", CStr(CDbl(fNde.GetAttribute(insertAt & "1")) + 1))
            End If
        Next '上处理t下包含要删除的行的(软高，软，公式，中心边界)轴的坐标.

        ' Lock cells are split into three disjoint groups by start: at or before the base while
        ' reaching it, strictly inside the block, and at or past its end. Cells ending before the
        ' base match none and keep their coordinates.
        If Not IsNothing(moLockAreaRoot) Then
            getvissNoderow = moLockAreaRoot.SelectNodes("sh/cell[../@i=" & sShId & " and @" & insertAt & "1<=" & lBaseRc & " and @" & insertAt & "2>=" & lBaseRc & "]")
            '包含此行列的锁定区域的坐标处理
            If getvissNoderow.Count > 0 Then
                delRc_procNode(getvissNoderow, insertAt, lBaseRc, lDelNumOnTp, "up", True, False, False)
            End If
            ' Strict bounds here mean base 5 and count 3 selects only starts 6 and 7; start 5
            ' belongs to the up group above and start 8 to the down group below.
            getvissNoderow = moLockAreaRoot.SelectNodes("sh/cell[../@i=" & sShId & " and @" & insertAt & "1>" & lBaseRc & " and @" & insertAt & "1<" & lBaseRc + lDelNumOnTp & "]")
            If getvissNoderow.Count > 0 Then
                delRc_procNode(getvissNoderow, insertAt, lBaseRc, lDelNumOnTp, "middle", True, False, False)
            End If
            getvissNoderow = moLockAreaRoot.SelectNodes("sh/cell[../@i=" & sShId & " and @" & insertAt & "1>=" & lBaseRc + lDelNumOnTp & "]")
            If getvissNoderow.Count > 0 Then
                delRc_procNode(getvissNoderow, insertAt, lBaseRc, lDelNumOnTp, "down", True, False, False)
            End If
            '上处理了所有的S.sh/cell/锁定区的坐标
        End If

        ' The sheet's rn or cn total drops by the count; the sheet element must exist, since the
        ' lookup result is used directly.
        pfsNode = moTpRoot.SelectSingleNode("WebContent/bk/sh[@i='" & sShId & "']")
        pfsNode.SetAttribute(insertAt & "n", CStr(CDbl(pfsNode.GetAttribute(insertAt & "n")) - lDelNumOnTp))

        ' Row heights for a row delete, and column widths below for a column delete, use the same
        ' three-way split but pass False for the first flag, unlike the lock areas.
        If insertAt = "r" Then
            getvissNoderow = pfsNode.SelectNodes("att/rows/rowheight/row[@r1<=" & lBaseRc & " and @r2>=" & lBaseRc & "]")
            If getvissNoderow.Count > 0 Then
                delRc_procNode(getvissNoderow, insertAt, lBaseRc, lDelNumOnTp, "up", False, False, False)
            End If
            getvissNoderow = pfsNode.SelectNodes("att/rows/rowheight/row[@r1>" & lBaseRc & " and @" & insertAt & "1<" & lBaseRc + lDelNumOnTp & "]")
            If getvissNoderow.Count > 0 Then
                delRc_procNode(getvissNoderow, insertAt, lBaseRc, lDelNumOnTp, "middle", False, False, False)
            End If
            getvissNoderow = pfsNode.SelectNodes("att/rows/rowheight/row[@r1>=" & lBaseRc + lDelNumOnTp & "]")
            If getvissNoderow.Count > 0 Then
                delRc_procNode(getvissNoderow, insertAt, lBaseRc, lDelNumOnTp, "down", False, False, False)
            End If
        End If


        If insertAt = "c" Then
            getvissNoderow = pfsNode.SelectNodes("att/cols/colwidth/col[@c1<=" & lBaseRc & " and @c2>=" & lBaseRc & "]")
            If getvissNoderow.Count > 0 Then
                delRc_procNode(getvissNoderow, insertAt, lBaseRc, lDelNumOnTp, "up", False, False, False)
            End If
            getvissNoderow = pfsNode.SelectNodes("att/cols/colwidth/col[@c1>" & lBaseRc & " and @" & insertAt & "1<" & lBaseRc + lDelNumOnTp & "]")
            If getvissNoderow.Count > 0 Then
                delRc_procNode(getvissNoderow, insertAt, lBaseRc, lDelNumOnTp, "middle", False, False, False)
            End If
            getvissNoderow = pfsNode.SelectNodes("att/cols/colwidth/col[@c1>=" & lBaseRc + lDelNumOnTp & "]")
            If getvissNoderow.Count > 0 Then
                delRc_procNode(getvissNoderow, insertAt, lBaseRc, lDelNumOnTp, "down", False, False, False)
            End If
        End If '上处理了所有的行列宽度属性

        ' Style entries live under the sheet's cssh element; if it is missing, the following
        ' SelectNodes call fails.
        mybeinîtRoot = moCsRoot.SelectSingleNode("cssh[@i=" & sShId & "]")
        '样式进度(列头),
        getvissNoderow = mybeinîtRoot.SelectNodes("c[@" & insertAt & "1>=" & lBaseRc & " and @" & insertAt & "1<" & lBaseRc + lDelNumOnTp & " and not(@" & insertAt & "2)]")
        ' Single-cell styles (no end attribute) whose start falls inside the block are removed
        ' outright instead of being shifted, e.g. a c entry at 6 with base 5 and count 3.
        If getvissNoderow.Count > 0 Then
            For Each fNde In getvissNoderow
                mybeinîtRoot.RemoveChild(fNde)
            Next
        End If
        '删除样式中间.ST到精度坐标要删除的行,且不是合并区域，[c过滤]

        getvissNoderow = mybeinîtRoot.SelectNodes("c[@" & insertAt & "1<=" & lBaseRc & " and @" & insertAt & "2>=" & lBaseRc & "]")
        ' Remaining style ranges go to delRc_procNode; the middle group here also requires the
        ' range to reach past the block.
        If getvissNoderow.Count > 0 Then
            delRc_procNode(getvissNoderow, insertAt, lBaseRc, lDelNumOnTp, "up", True, False, False)
        End If
        getvissNoderow = mybeinîtRoot.SelectNodes("c[@" & insertAt & "1>" & lBaseRc & "and @" & insertAt & "1<" & lBaseRc + lDelNumOnTp & " and @" & insertAt & "2>=" & lBaseRc + lDelNumOnTp & "]")
        If getvissNoderow.Count > 0 Then
            delRc_procNode(getvissNoderow, insertAt, lBaseRc, lDelNumOnTp, "middle", True, False, False)
        End If
        getvissNoderow = mybeinîtRoot.SelectNodes("c[@" & insertAt & "1>=" & lBaseRc + lDelNumOnTp & "]")
        If getvissNoderow.Count > 0 Then
            delRc_procNode(getvissNoderow, insertAt, lBaseRc, lDelNumOnTp, "down", True, False, False)
        End If
        '上处理了所有的S.cssh/c/坐标进度两个属性的坐标[包括按行删除和按列删除]

        If printProp IsNot Nothing AndAlso printProp.Length > 0 Then
            ' The print properties are parsed from the string, the RT/Sheet element for this sheet
            ' is passed to delRc_print, and the whole document is serialized back into printProp
            ' even when no Sheet matches.
            Dim tempDoc As New XmlDocument
            tempDoc.LoadXml(printProp)
            Dim tempRoot As XmlElement = tempDoc.DocumentElement
            fNde = tempRoot.SelectSingleNode("RT/Sheet[@sh=" & sShId & "]")
            If Not fNde Is Nothing Then
                delRc_print(fNde, insertAt, sShId, lBaseRc, lDelNumOnTp)
            End If
            printProp = tempRoot.OuterXml
        End If
        '''' Handle Rc-Prop insertAt r/c will be handled later use delRc_print => delRc_procNode ''''

        pfsNode = moFsRoot
        ' The formula-range trees are optional; each block is skipped when its root is Nothing.
        If pfsNode Is Nothing Then

        Else
            ' rc ranges carry their own sh and use the same three groups; their pc children are
            ' processed separately below with the third flag set to True.
            getvissNoderow = pfsNode.SelectNodes("fm/rcs/rc[@sh=" & sShId & " and @" & insertAt & "1<=" & lBaseRc & " and @" & insertAt & "2>=" & lBaseRc & "]")
            If getvissNoderow.Count > 0 Then
                delRc_procNode(getvissNoderow, insertAt, lBaseRc, lDelNumOnTp, "up", True, True, False)
            End If
            getvissNoderow = pfsNode.SelectNodes("fm/rcs/rc[@sh=" & sShId & " and @" & insertAt & "1>" & lBaseRc & " and @" & insertAt & "1<" & lBaseRc + lDelNumOnTp & "]")
            If getvissNoderow.Count > 0 Then
                delRc_procNode(getvissNoderow, insertAt, lBaseRc, lDelNumOnTp, "middle", True, True, False)
            End If
            getvissNoderow = pfsNode.SelectNodes("fm/rcs/rc[@sh=" & sShId & " and @" & insertAt & "1>=" & lBaseRc + lDelNumOnTp & "]")
            If getvissNoderow.Count > 0 Then
                delRc_procNode(getvissNoderow, insertAt, lBaseRc, lDelNumOnTp, "down", True, True, False)
            End If
            '处理了所有的C.fm/rcs/RC的属性坐标[包括按行删除和按列删除]

            getvissNoderow = pfsNode.SelectNodes("fm/rcs/rc/pc[@sh=" & sShId & " and @" & insertAt & "1<=" & lBaseRc & " and @" & insertAt & "2>=" & lBaseRc & "]")
            If getvissNoderow.Count > 0 Then
                delRc_procNode(getvissNoderow, insertAt, lBaseRc, lDelNumOnTp, "up", True, True, True)
            End If
            getvissNoderow = pfsNode.SelectNodes("fm/rcs/rc/pc[@sh=" & sShId & " and @" & insertAt & "1>" & lBaseRc & " and @" & insertAt & "1<" & lBaseRc + lDelNumOnTp & "]")
            If getvissNoderow.Count > 0 Then
                delRc_procNode(getvissNoderow, insertAt, lBaseRc, lDelNumOnTp, "middle", True, True, True)
            End If
            getvissNoderow = pfsNode.SelectNodes("fm/rcs/rc/pc[@sh=" & sShId & " and @" & insertAt & "1>=" & lBaseRc + lDelNumOnTp & "]")
            If getvissNoderow.Count > 0 Then
                delRc_procNode(getvissNoderow, insertAt, lBaseRc, lDelNumOnTp, "down", True, True, True)
            End If
            '处理了所有的C.fm/rcs/RC/PC的属性坐标
        End If

        ' moFcsAllRoot is held in an Object variable, so the SelectNodes calls below are
        ' late-bound, which Option Strict Off allows.
        getvisNodemyNode = moFcsAllRoot
        If getvisNodemyNode Is Nothing Then

        Else
            getvissNoderow = getvisNodemyNode.SelectNodes("fcs/rng[@sh=" & sShId & " and @" & insertAt & "1<=" & lBaseRc & " and @" & insertAt & "2>=" & lBaseRc & "]")
            If getvissNoderow.Count > 0 Then
                delRc_procNode(getvissNoderow, insertAt, lBaseRc, lDelNumOnTp, "up", True, True, False)
            End If
            getvissNoderow = getvisNodemyNode.SelectNodes("fcs/rng[@sh=" & sShId & " and @" & insertAt & "1>" & lBaseRc & " and @" & insertAt & "1<" & lBaseRc + lDelNumOnTp & "]")
            If getvissNoderow.Count > 0 Then
                delRc_procNode(getvissNoderow, insertAt, lBaseRc, lDelNumOnTp, "middle", True, True, False)
            End If
            getvissNoderow = getvisNodemyNode.SelectNodes("fcs/rng[@sh=" & sShId & " and @" & insertAt & "1>=" & lBaseRc + lDelNumOnTp & "]")
            If getvissNoderow.Count > 0 Then
                delRc_procNode(getvissNoderow, insertAt, lBaseRc, lDelNumOnTp, "down", True, True, False)
            End If
            '处理了所有的C.fcs/rng的属性坐标[包括按行删除和按列删除]

            getvissNoderow = getvisNodemyNode.SelectNodes("fcs/fc/fm/pc[@sh=" & sShId & " and @" & insertAt & "1<=" & lBaseRc & " and @" & insertAt & "2>=" & lBaseRc & "]")
            '包含删除行列的r1<=lbaseR and r2>=的公式
            If getvissNoderow.Count > 0 Then
                ' Unlike the rng ranges, these pc entries pass False as the first flag and True as
                ' the third.
                delRc_procNode(getvissNoderow, insertAt, lBaseRc, lDelNumOnTp, "up", False, True, True)
            End If
            getvissNoderow = getvisNodemyNode.SelectNodes("fcs/fc/fm/pc[@sh=" & sShId & " and @" & insertAt & "1>" & lBaseRc & " and @" & insertAt & "1<" & lBaseRc + lDelNumOnTp & "]")
            If getvissNoderow.Count > 0 Then
                delRc_procNode(getvissNoderow, insertAt, lBaseRc, lDelNumOnTp, "middle", False, True, True)
            End If
            getvissNoderow = getvisNodemyNode.SelectNodes("fcs/fc/fm/pc[@sh=" & sShId & " and @" & insertAt & "1>=" & lBaseRc + lDelNumOnTp & "]")
            If getvissNoderow.Count > 0 Then
                delRc_procNode(getvissNoderow, insertAt, lBaseRc, lDelNumOnTp, "down", False, True, True)
            End If
            '上处理了所有的C.fcs/fc/fm/pc的属性坐标
        End If
        ' Called once every tree has been rewritten, with the updated moTpRoot.
        loadRoot(moTpRoot)
    End Sub

	
	''' <summary>
	''' Applies the deletion to the Prop children of one print Sheet element. lOldR2 is the first
	''' removed index and insertRowNum the count; taking the absolute value lets a negative count be
	''' passed, so -3 acts as 3.
	''' </summary>
	Private Sub delRc_print(ByVal propNode As XmlNode, ByVal insertAt As String, ByVal sh As String, ByVal lOldR2 As Long, ByVal insertRowNum As Long)

        Dim nodes As XmlNodeList

        insertRowNum = Math.Abs(insertRowNum)

        '包括删除的Prop
        nodes = propNode.SelectNodes("Prop[@" & insertAt & "1>=" & lOldR2 & " and @" & insertAt & "1<" & lOldR2 + insertRowNum & " and (not(@" & insertAt & "2) or @" & insertAt & "2>=" & lOldR2 & " and @" & insertAt & "2<" & lOldR2 + insertRowNum & " ) ]")
        If nodes.Count > 0 Then
        End If
        '包含删除行列的Prop
        nodes = propNode.SelectNodes("Prop[@" & insertAt & "1<" & lOldR2 & " and @" & insertAt & "2>=" & lOldR2 & "]")
        ' Props that start strictly before the base go to the up group; a Prop starting exactly at
        ' the base goes to the middle group when it reaches past the block.
        If nodes.Count > 0 Then
            delRc_procNode(nodes, insertAt, lOldR2, insertRowNum, "up", True, False, False)
        End If
        '删除行列下面的Prop，包括删除的行列
        nodes = propNode.SelectNodes("Prop[@" & insertAt & "1>=" & lOldR2 & " and @" & insertAt & "1<" & lOldR2 + insertRowNum & " and @" & insertAt & "2>=" & lOldR2 + insertRowNum & "]")
        If nodes.Count > 0 Then
            delRc_procNode(nodes, insertAt, lOldR2, insertRowNum, "middle", True, False, False)
        End If
        '删除行列下面的Prop，不包括删除的行列
        nodes = propNode.SelectNodes("Prop[@" & insertAt & "1>=" & lOldR2 + insertRowNum & "]")
        ' Props wholly after the block, e.g. r1>=8 for base 5 and count 3, form the down group.
        If nodes.Count > 0 Then
            delRc_procNode(nodes, insertAt, lOldR2, insertRowNum, "down", True, False, False)
        End If
    End Sub



#End Region

End Class
End Namespace
