' Shrinks one sheet's workbook model by a block of deleted rows or columns and keeps the stored
' ranges consistent with the new size. delRc_procTp takes the expanded template node and walks
' each store the class holds for that sheet: other templates and their f children, lock areas, the
' sheet's row or column count, row heights or column widths, cell styles, print properties,
' formulas, format conditions and charts. In each store, ranges are sorted into three groups
' ("up", "middle" and "down") by XPath comparisons against the base index and the deletion count,
' and delRc_procNode does the adjusting. delRc_print applies the same split to print properties.
' The template cache is reloaded once all stores are updated.
Option Strict Off
Option Explicit On

Imports System
Imports System.Xml
Imports System.Web.HttpContext
Imports System.Configuration.ConfigurationSettings



Partial Public Class BaseBook

  ''' <summary>
  ''' insertAt is "r" or "c" and picks which attribute pair (r1/r2 or c1/c2, plus rn or cn) is read
  ''' and written. printProp is ByRef, so the caller gets back the print-property XML after it has
  ''' been reserialized.
  ''' </summary>
  Private Sub delRc_procTp(ByVal insertAt As String, _
                      ByRef tNode As XmlElement, _
                      ByVal lBaseRc As Integer, _
                         ByVal lDelNumOnTp As Integer, _
                         Optional ByRef printProp As String = "")

    Dim sh As String = tNode.GetAttribute("sh")
    ' The children of the template node that are left alone are those whose hm attribute equals
    ' this value: 2 when rows are deleted and 1 when columns are deleted.
    Dim cellType As Integer = 2 ' 1=cellt, 2=cell
    If insertAt = "c" Then
      cellType = 1
    End If


    ' The template's own end index drops by the deletion count, while its start stays the same.
    ' Every attribute read here goes through CDbl, so it must hold a number.
    tNode.SetAttribute(insertAt & "2", CStr(CDbl(tNode.GetAttribute(insertAt & "2")) - lDelNumOnTp))
    For Each lNode As XmlElement In tNode.ChildNodes
      If CDbl(lNode.GetAttribute("hm")) <> cellType Then
        lNode.SetAttribute(insertAt & "2", CStr(CDbl(lNode.GetAttribute(insertAt & "2")) - lDelNumOnTp))
      End If
    Next
    Dim TRng As XmlElement

    Dim tNodes As XmlNodeList

    ' The template's id is used to leave it out of every query below, since it was already
    ' adjusted above. Sheet and index values are placed unquoted in the XPath, so they are
    ' compared as numbers.
    Dim i As String = tNode.GetAttribute("i")
    ' Other templates on this sheet that start at or after lBaseRc + lDelNumOnTp move back by the
    ' full count. For example, with lBaseRc=10 and 3 deleted, r1=15 and r2=20 become 12 and 17.
    tNodes = moTpRoot.SelectNodes("ts/t[@i!='" & i & "' and @sh=" & sh & " and @" & insertAt & "1>=" & (lBaseRc + lDelNumOnTp) & "]")
    For Each TRng In tNodes
      TRng.SetAttribute(insertAt & "1", CStr(CDbl(TRng.GetAttribute(insertAt & "1")) - lDelNumOnTp))
      TRng.SetAttribute(insertAt & "2", CStr(CDbl(TRng.GetAttribute(insertAt & "2")) - lDelNumOnTp))
    Next

    ' Other templates that straddle lBaseRc keep their start and lose only their end.
    tNodes = moTpRoot.SelectNodes("ts/t[@i!='" & i & "' and @sh=" & sh & " and (@" & insertAt & "1<=" & lBaseRc & " and @" & insertAt & "2>=" & lBaseRc & ")]")
    For Each TRng In tNodes
      TRng.SetAttribute(insertAt & "2", CStr(CDbl(TRng.GetAttribute(insertAt & "2")) - lDelNumOnTp))
      ' When fewer than 2 rows or columns would remain, the end is reset to start + 1. For
      ' example, r1=5 and r2=6 with 3 deleted gives r2=3, which is reset to 6.
      If CDbl(TRng.GetAttribute(insertAt & "2")) - CDbl(TRng.GetAttribute(insertAt & "1")) + 1 < 2 Then
        TRng.SetAttribute(insertAt & "2", CStr(CDbl(TRng.GetAttribute(insertAt & "1")) + 1))
      End If
    Next

    ' The f children of other templates follow the same two rules as the templates. The sheet test
    ' is on the f node itself, and the id test is on its parent.
    tNodes = moTpRoot.SelectNodes("ts/t/f[../@i!='" & i & "' and @sh=" & sh & " and @" & insertAt & "1>=" & (lBaseRc + lDelNumOnTp) & "]")
    For Each TRng In tNodes
      TRng.SetAttribute(insertAt & "1", CStr(CDbl(TRng.GetAttribute(insertAt & "1")) - lDelNumOnTp))
      TRng.SetAttribute(insertAt & "2", CStr(CDbl(TRng.GetAttribute(insertAt & "2")) - lDelNumOnTp))
    Next

    tNodes = moTpRoot.SelectNodes("ts/t/f[../@i!='" & i & "' and @sh=" & sh & " and (@" & insertAt & "1<=" & lBaseRc & " and @" & insertAt & "2>=" & lBaseRc & ")]")
    For Each TRng In tNodes
      TRng.SetAttribute(insertAt & "2", CStr(CDbl(TRng.GetAttribute(insertAt & "2")) - lDelNumOnTp))
      If CDbl(TRng.GetAttribute(insertAt & "2")) - CDbl(TRng.GetAttribute(insertAt & "1")) + 1 < 2 Then
        TRng.SetAttribute(insertAt & "2", CStr(CDbl(TRng.GetAttribute(insertAt & "1")) + 1))
      End If
    Next

    ' Lock areas are optional. Their cells are matched by the id of the parent sh node, not by an
    ' sh attribute.
    If Not IsNothing(moLockAreaRoot) Then
      ' The three groups: "up" spans lBaseRc; "middle" starts after lBaseRc but before lBaseRc +
      ' count; "down" starts at or after lBaseRc + count. With lBaseRc=10 and 3 deleted, starts of
      ' 11 and 12 are middle and 13 or more is down.
      tNodes = moLockAreaRoot.SelectNodes("sh/cell[../@i=" & sh & " and @" & insertAt & "1<=" & lBaseRc & " and @" & insertAt & "2>=" & lBaseRc & "]")
      If tNodes.Count > 0 Then
        delRc_procNode(tNodes, insertAt, lBaseRc, lDelNumOnTp, "up", True, False,
                       False)
      End If

      tNodes = moLockAreaRoot.SelectNodes("sh/cell[../@i=" & sh & " and @" & insertAt & "1>" & lBaseRc & " and @" & insertAt & "1<" & lBaseRc + lDelNumOnTp & "]")
      If tNodes.Count > 0 Then
        delRc_procNode(tNodes, insertAt, lBaseRc, lDelNumOnTp, "middle", True, False,
                       False)
      End If

      tNodes = moLockAreaRoot.SelectNodes("sh/cell[../@i=" & sh & " and @" & insertAt & "1>=" & lBaseRc + lDelNumOnTp & "]")
      If tNodes.Count > 0 Then
        delRc_procNode(tNodes, insertAt, lBaseRc, lDelNumOnTp, "down", True, False,
                       False)
      End If
    End If

    ' REVISED TO USE VALUE OF INSERTAT
    Dim shTRoot As XmlElement
    ' Here the sheet id is quoted in the XPath, unlike the other queries. The sheet node must
    ' exist, because its rn or cn count is reduced on the next line.
    shTRoot = moTpRoot.SelectSingleNode("WebContent/bk/sh[@i='" & sh & "']")
    shTRoot.SetAttribute(insertAt & "n", CStr(CDbl(shTRoot.GetAttribute(insertAt & "n")) - lDelNumOnTp))

    ' may have multiple parent nodes here, should be general
    If insertAt = "r" Then
      tNodes = shTRoot.SelectNodes("att/rows/rowheight/row[@r1<=" & lBaseRc & " and @r2>=" & lBaseRc & "]")
      If tNodes.Count > 0 Then
        delRc_procNode(tNodes, insertAt, lBaseRc, lDelNumOnTp, "up", False, False,
                       False)
      End If

      tNodes = shTRoot.SelectNodes("att/rows/rowheight/row[@r1>" & lBaseRc & " and @" & insertAt & "1<" & lBaseRc + lDelNumOnTp & "]")
      If tNodes.Count > 0 Then
        delRc_procNode(tNodes, insertAt, lBaseRc, lDelNumOnTp, "middle", False, False,
                       False)
      End If

      tNodes = shTRoot.SelectNodes("att/rows/rowheight/row[@r1>=" & lBaseRc + lDelNumOnTp & "]")
      If tNodes.Count > 0 Then
        delRc_procNode(tNodes, insertAt, lBaseRc, lDelNumOnTp, "down", False, False,
                       False)
      End If
    ElseIf insertAt = "c" Then
      tNodes = shTRoot.SelectNodes("att/cols/colwidth/col[@c1<=" & lBaseRc & " and @c2>=" & lBaseRc & "]")
      If tNodes.Count > 0 Then
        delRc_procNode(tNodes, insertAt, lBaseRc, lDelNumOnTp, "up", False, False,
                       False)
      End If

      tNodes = shTRoot.SelectNodes("att/cols/colwidth/col[@c1>" & lBaseRc & " and @" & insertAt & "1<" & lBaseRc + lDelNumOnTp & "]")
      If tNodes.Count > 0 Then
        delRc_procNode(tNodes, insertAt, lBaseRc, lDelNumOnTp, "middle", False, False,
                       False)
      End If

      tNodes = shTRoot.SelectNodes("att/cols/colwidth/col[@c1>=" & lBaseRc + lDelNumOnTp & "]")
      If tNodes.Count > 0 Then
        delRc_procNode(tNodes, insertAt, lBaseRc, lDelNumOnTp, "down", False, False,
                       False)
      End If
    End If


    Dim shCNode As XmlElement
    shCNode = moCsRoot.SelectSingleNode("cssh[@i=" & sh & "]")
    ' Only remove single cells, not spans.
    tNodes = shCNode.SelectNodes("c[@" & insertAt & "1>=" & lBaseRc & " and @" & insertAt & "1<" & lBaseRc + lDelNumOnTp & " and not(@" & insertAt & "2)]")
    ' Single cells are removed before the span queries run, so they cannot also be picked as "up"
    ' or "middle". Single cells without an end attribute that start at or after lBaseRc + count
    ' are still picked by the "down" query.
    If tNodes.Count > 0 Then
      For Each TRng In tNodes
        shCNode.RemoveChild(TRng)
      Next
    End If
    ' A cell with no end attribute cannot match this query, so only spans that reach lBaseRc are
    ' "up".
    tNodes = shCNode.SelectNodes("c[@" & insertAt & "1<=" & lBaseRc & " and @" & insertAt & "2>=" & lBaseRc & "]")
    If tNodes.Count > 0 Then
      delRc_procNode(tNodes, insertAt, lBaseRc, lDelNumOnTp, "up", True, False, False)
    End If

    ' The "middle" group for cell styles also needs the span to end at or after lBaseRc + count, a
    ' condition the other stores do not use.
    tNodes = shCNode.SelectNodes("c[@" & insertAt & "1>" & lBaseRc & "and @" & insertAt & "1<" & lBaseRc + lDelNumOnTp & " and @" & insertAt & "2>=" & lBaseRc + lDelNumOnTp & "]")
    If tNodes.Count > 0 Then
      delRc_procNode(tNodes, insertAt, lBaseRc, lDelNumOnTp, "middle", True, False, False)
    End If

    tNodes = shCNode.SelectNodes("c[@" & insertAt & "1>=" & lBaseRc + lDelNumOnTp & "]")
    If tNodes.Count > 0 Then
      delRc_procNode(tNodes, insertAt, lBaseRc, lDelNumOnTp, "down", True, False, False)
    End If

    ' Print properties arrive as an XML string. They are parsed into a separate document, and only
    ' the Sheet node whose sh matches this sheet is adjusted.
    If printProp IsNot Nothing AndAlso printProp.Length > 0 Then
      Dim pSubtotalRoot As XmlElement
      Dim pDoc As New XmlDocument
      pDoc.LoadXml(printProp)
      pSubtotalRoot = pDoc.DocumentElement
      Dim shPNode As XmlElement
      shPNode = pSubtotalRoot.SelectSingleNode("RT/Sheet[@sh=" & sh & "]")

      If Not shPNode Is Nothing Then
        delRc_print(shPNode, insertAt, sh, lBaseRc, lDelNumOnTp)
      End If
      ' The string is replaced even when no matching Sheet node exists, so the caller always gets
      ' back the reserialized root.
      printProp = pSubtotalRoot.OuterXml
    End If

    Dim shFNode As XmlElement
    ' Formula ranges are optional. Each rc range and each of its pc children goes through the
    ' three groups, with different flags passed to delRc_procNode.
    shFNode = moFsRoot

    If Not shFNode Is Nothing Then
      ' REVISED TO USE VALUE OF INSERTAT
      ' may have multiple parent nodes here, should be general
      tNodes = shFNode.SelectNodes("fm/rcs/rc[@sh=" & sh & " and @" & insertAt & "1<=" & lBaseRc & " and @" & insertAt & "2>=" & lBaseRc & "]")
      If tNodes.Count > 0 Then
        delRc_procNode(tNodes, insertAt, lBaseRc, lDelNumOnTp, "up", True, True, False)
      End If

      tNodes = shFNode.SelectNodes("fm/rcs/rc[@sh=" & sh & " and @" & insertAt & "1>" & lBaseRc & " and @" & insertAt & "1<" & lBaseRc + lDelNumOnTp & "]")
      If tNodes.Count > 0 Then
        delRc_procNode(tNodes, insertAt, lBaseRc, lDelNumOnTp, "middle", True, True, False)
      End If

      tNodes = shFNode.SelectNodes("fm/rcs/rc[@sh=" & sh & " and @" & insertAt & "1>=" & lBaseRc + lDelNumOnTp & "]")
      If tNodes.Count > 0 Then
        delRc_procNode(tNodes, insertAt, lBaseRc, lDelNumOnTp, "down", True, True, False)
      End If

      tNodes = shFNode.SelectNodes("fm/rcs/rc/pc[@sh=" & sh & " and @" & insertAt & "1<=" & lBaseRc & " and @" & insertAt & "2>=" & lBaseRc & "]")
      If tNodes.Count > 0 Then
        delRc_procNode(tNodes, insertAt, lBaseRc, lDelNumOnTp, "up", True, True, True)
      End If

      tNodes = shFNode.SelectNodes("fm/rcs/rc/pc[@sh=" & sh & " and @" & insertAt & "1>" & lBaseRc & " and @" & insertAt & "1<" & lBaseRc + lDelNumOnTp & "]")
      If tNodes.Count > 0 Then
        delRc_procNode(tNodes, insertAt, lBaseRc, lDelNumOnTp, "middle", True, True, True)
      End If

      tNodes = shFNode.SelectNodes("fm/rcs/rc/pc[@sh=" & sh & " and @" & insertAt & "1>=" & lBaseRc + lDelNumOnTp & "]")
      If tNodes.Count > 0 Then
        delRc_procNode(tNodes, insertAt, lBaseRc, lDelNumOnTp, "down", True, True, True)
      End If
    End If

    ' Declared as Object, so the SelectNodes calls below are late-bound, which Option Strict Off
    ' allows.
    Dim shFCsNode As Object
    shFCsNode = moFcsAllRoot
    If Not shFCsNode Is Nothing Then
      ' conditions do not take template into account
      tNodes = shFCsNode.SelectNodes("fcs/rng[@sh=" & sh & " and @" & insertAt & "1<=" & lBaseRc & " and @" & insertAt & "2>=" & lBaseRc & "]")

      If tNodes.Count > 0 Then
        delRc_procNode(tNodes, insertAt, lBaseRc, lDelNumOnTp, "up", True, True, False)
      End If

      tNodes = shFCsNode.SelectNodes("fcs/rng[@sh=" & sh & " and @" & insertAt & "1>" & lBaseRc & " and @" & insertAt & "1<" & lBaseRc + lDelNumOnTp & "]")

      If tNodes.Count > 0 Then
        delRc_procNode(tNodes, insertAt, lBaseRc, lDelNumOnTp, "middle", True, True, False)
      End If

      tNodes = shFCsNode.SelectNodes("fcs/rng[@sh=" & sh & " and @" & insertAt & "1>=" & lBaseRc + lDelNumOnTp & "]")

      If tNodes.Count > 0 Then
        delRc_procNode(tNodes, insertAt, lBaseRc, lDelNumOnTp, "down", True, True, False)
      End If

      ' The pc nodes under conditional formulas pass False as the first flag, while the fcs/rng
      ' ranges above pass True.
      tNodes = shFCsNode.SelectNodes("fcs/fc/fm/pc[@sh=" & sh & " and @" & insertAt & "1<=" & lBaseRc & " and @" & insertAt & "2>=" & lBaseRc & "]")
      ' conditions do not take template into account
      If tNodes.Count > 0 Then
        delRc_procNode(tNodes, insertAt, lBaseRc, lDelNumOnTp, "up", False, True, True)
      End If

      tNodes = shFCsNode.SelectNodes("fcs/fc/fm/pc[@sh=" & sh & " and @" & insertAt & "1>" & lBaseRc & " and @" & insertAt & "1<" & lBaseRc + lDelNumOnTp & "]")
      If tNodes.Count > 0 Then
        delRc_procNode(tNodes, insertAt, lBaseRc, lDelNumOnTp, "middle", False, True, True)
      End If

      tNodes = shFCsNode.SelectNodes("fcs/fc/fm/pc[@sh=" & sh & " and @" & insertAt & "1>=" & lBaseRc + lDelNumOnTp & "]")
      If tNodes.Count > 0 Then
        delRc_procNode(tNodes, insertAt, lBaseRc, lDelNumOnTp, "down", False, True, True)
      End If
    End If
    If Not moChartsRoot Is Nothing Then
      ' A chart's ranges on this sheet (1-based "sheet") shrink and move as the expansion grew them.
      tNodes = moChartsRoot.SelectNodes(".//item[@sheet=" & sh & " and @" & insertAt & "1<=" & lBaseRc & " and @" & insertAt & "2>=" & lBaseRc & "]")
      ' Charts use the same three groups as the other stores, with all three flags False.
      If tNodes.Count > 0 Then delRc_procNode(tNodes, insertAt, lBaseRc, lDelNumOnTp, "up", False, False, False)
      tNodes = moChartsRoot.SelectNodes(".//item[@sheet=" & sh & " and @" & insertAt & "1>" & lBaseRc & " and @" & insertAt & "1<" & lBaseRc + lDelNumOnTp & "]")
      If tNodes.Count > 0 Then delRc_procNode(tNodes, insertAt, lBaseRc, lDelNumOnTp, "middle", False, False, False)
      tNodes = moChartsRoot.SelectNodes(".//item[@sheet=" & sh & " and @" & insertAt & "1>=" & lBaseRc + lDelNumOnTp & "]")
      If tNodes.Count > 0 Then delRc_procNode(tNodes, insertAt, lBaseRc, lDelNumOnTp, "down", False, False, False)
    End If
    ' no need to reload tpp, as we do not make changes there.

    ' last, reload caches.  insure it gets reloaded.
    loadRoot(moTpRoot)
  End Sub
  ''' <summary>
  ''' lOldR2 plays the role of lBaseRc and insertRowNum the role of the deletion count, so the band
  ''' runs from lOldR2 up to lOldR2 + insertRowNum.
  ''' </summary>
  Private Sub delRc_print(ByVal propNode As XmlNode, ByVal insertAt As String, ByVal sh As String, ByVal lOldR2 As Long, ByVal insertRowNum As Long)
    ' The count is made positive, so a negative argument selects the same band as its absolute
    ' value.
    insertRowNum = Math.Abs(insertRowNum)

    Dim tNodes As XmlNodeList
    ' conditions do not take template into account
    tNodes = propNode.SelectNodes("Prop[@" & insertAt & "1>=" & lOldR2 & " and @" & insertAt & "1<" & lOldR2 + insertRowNum & " and (not(@" & insertAt & "2) or @" & insertAt & "2>=" & lOldR2 & " and @" & insertAt & "2<" & lOldR2 + insertRowNum & " ) ]")
    If tNodes.Count > 0 Then
    End If

    ' conditions do not take template into account
    tNodes = propNode.SelectNodes("Prop[@" & insertAt & "1<" & lOldR2 & " and @" & insertAt & "2>=" & lOldR2 & "]")
    If tNodes.Count > 0 Then

      delRc_procNode(tNodes, insertAt, lOldR2, insertRowNum, "up", True, False,
                     False)
    End If
    ' "middle" is a property that starts inside the band and ends at or past its end. With
    ' lOldR2=10 and 3 deleted, r1=11 and r2=14 qualify.
    tNodes = propNode.SelectNodes("Prop[@" & insertAt & "1>=" & lOldR2 & "and @" & insertAt & "1<" & lOldR2 + insertRowNum & " and @" & insertAt & "2>=" & lOldR2 + insertRowNum & "]")
    If tNodes.Count > 0 Then
      delRc_procNode(tNodes, insertAt, lOldR2, insertRowNum, "middle", True, False,
                     False)
    End If

    ' conditions do not take template into account
    tNodes = propNode.SelectNodes("Prop[@" & insertAt & "1>=" & lOldR2 + insertRowNum & "]")
    ' Properties starting at or after lOldR2 + insertRowNum form the "down" group, whether or not
    ' they have an end attribute.
    If tNodes.Count > 0 Then
      delRc_procNode(tNodes, insertAt, lOldR2, insertRowNum, "down", True, False,
                     False)
    End If
  End Sub
End Class
