' Builds the XML data snapshot ("d" element, optionally wrapped in "rc") of the sheet values held
' in ArrV, following the table layout described by the moTpRoot template. makeRcXml walks each
' template "t" node and chooses a layout by its "s" attribute: a single record, floating rows or
' columns, or a cross table. For every template field it reads a cell through getValForXml and
' writes one "f" element carrying the value and, when printing, formatted text. When required
' fields are empty it also collects per-cell error Hashtables into errSpec. In print mode it then
' calls SetShapeInfoForPrint for picture fields, followed by print_cutSheet and
' makeRcXml_getCellNotInFld.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports ESCore.IWorkPlug
Imports ES.Utils

Partial Public Class BaseBook

#Region "旧结构的模板,保存后销毁"
#End Region


#Region "生成Rc"
       '///自动上报模式,moTpRootOld参数传入旧Rm结构的模板. topTagIsRc=绑定表模式时整表上报的情况。
       '///如果为false时一报数据生成Rc为<d>...</d>,否则为<rc><d>...</d></rc>,食堂分析数据下载会用到.
       Function makeRcXml(Optional ByVal moTpRootOld As XmlElement = Nothing, Optional ByVal topTagIsRc As Boolean = True, _
                                   Optional ByVal needChkNull As Boolean = False, Optional ByVal needChkDataType As Boolean = False, Optional ByRef hasError As Boolean = False, _
                                   Optional ByRef errSheetNo As Integer = -1, Optional ByRef errSpec As ArrayList = Nothing, _
                           Optional ByRef useForPrint As Boolean = False, Optional ByRef sh As Integer = -1, Optional ByVal mRm As Resources.ResourceManager = Nothing) As String
           ' In this method c and m hold the sheet row and column of the cell being read, t is the
           ' 0-based sheet index, n is the field's "bt" type, and nu marks whether the current "t"
           ' or "r" output node was created in this pass or reused.
           Dim allCellIsNull, needReSetCol, errNotNull, nu, nodeHNotNull As Boolean, i, j, t, r, c, m, n, nn As Integer, xNd, dd As XmlDocument, nr, nc As Integer, rTmp As XmlElement = Nothing
           Dim nodeT As XmlElement = Nothing, nodeR As XmlElement = Nothing, nodeF As XmlElement = Nothing, tLst As XmlNodeList, rN As XmlElement = Nothing
           Dim tPath, rPath, cPath As String, tNo, fmt As String
           Dim nullInfo As String = "" '//记录空值的列表
           Dim rowNullInfo As String = ""
           Dim shareRc As XmlElement = Nothing
           Dim err As Hashtable
           Dim tmpCs As String
           Dim moFld As XmlElement = Nothing, nodeH As XmlElement


           ' With no template there is nothing to describe, so callers get an empty string instead
           ' of an empty "d" element.
           If moTpRoot Is Nothing Then Return String.Empty
           allCellIsNull = True
           needReSetCol = True

           xNd = New XmlDocument
           rPath = ""
           fmt = ""
           ' Print mode with a sheet number keeps only the template tables whose "sh" equals that
           ' number; in every other case all "t" descendants are processed.
           If Not useForPrint OrElse sh = -1 Then
               tLst = moTpRoot.GetElementsByTagName("t")
           Else
               tLst = moTpRoot.SelectNodes("ts/t[@sh=" & sh & "]")
           End If

           rTmp = Nothing

           dd = xNd
           ' rTmp is always Nothing here, so every call starts a fresh "d" root owned by the new
           ' document xNd. All output nodes must be created through dd so they can be appended to
           ' it.
           If rTmp Is Nothing Then
               rTmp = dd.CreateElement("d")
               nu = True
           End If
           For Each nodeT In tLst
               nullInfo = ""
               rowNullInfo = ""
               t = nodeT.GetAttribute("sh") - 1 '//这里-1,因为它是从1开始.
               Dim preT As Integer
               ' Option Strict Off turns the "s" attribute into an Integer implicitly. It chooses
               ' the layout: 1 is a single record, 2 is rows running down, 3 is columns running
               ' across, and 4 is a cross table.
               preT = nodeT.GetAttribute("s")
               tNo = nodeT.GetAttribute("i")
               ' An output "t" is reused only when an earlier template table in this same call had
               ' the same "i". Its rows and fields are then merged rather than duplicated.
               nodeR = rTmp.SelectSingleNode("t[@i='" & tNo & "']")
               If nodeR Is Nothing Then
                   nu = True
               Else
                   nu = False
                   ' For a reused cross table the row and column counts are recomputed from the
                   ' header fields. Case 4 below reads them back as rn1 and rn2.
                   If preT = 4 Then
                       '//固定表加载多选题仍有r2和c2代表行号和列号,而不是范围
                       nodeF = nodeT.SelectSingleNode("f[@hm=1]")
                       nodeR.SetAttribute("rn1", CLng(nodeF.GetAttribute("r2")) - CLng(nodeF.GetAttribute("r1")) + 1)
                       nodeF = nodeT.SelectSingleNode("f[@hm=2]")
                       nodeR.SetAttribute("rn2", CLng(nodeF.GetAttribute("c2")) - CLng(nodeF.GetAttribute("c1")) + 1)
                   End If
               End If
               If nu Then
                   nodeR = dd.CreateElement("t")
                   rTmp.AppendChild(nodeR)
                   nodeR.SetAttribute("i", tNo)
                   If preT = 4 Then
                       '//固定表加载多选题仍有r2和c2代表行号和列号,而不是范围
                       nodeF = nodeT.SelectSingleNode("f[@hm=1]")
                       ' rn1 is the number of rows spanned by the hm=1 header field, and rn2 is
                       ' the number of columns spanned by the hm=2 field. For example, r1=5 and
                       ' r2=7 give rn1=3.
                       nodeR.SetAttribute("rn1", CLng(nodeF.GetAttribute("r2")) - CLng(nodeF.GetAttribute("r1")) + 1)
                       nodeF = nodeT.SelectSingleNode("f[@hm=2]")
                       nodeR.SetAttribute("rn2", CLng(nodeF.GetAttribute("c2")) - CLng(nodeF.GetAttribute("c1")) + 1)
                   End If
               End If
               Select Case preT
                   Case 1
                       ' A single-record table always has exactly one "r" with n=1. A reused table
                       ' writes into its first existing row.
                       If Not nu And nodeR.ChildNodes.Count > 0 Then
                           rN = nodeR.FirstChild
                       Else
                           nu = True
                           rN = dd.CreateElement("r")
                           rN.SetAttribute("n", 1)
                           nodeR.AppendChild(rN)
                       End If
                       For Each nodeF In nodeT.ChildNodes
                           cPath = nodeF.GetAttribute("i")
                           ' Each field's own r1 and c1 give the one cell it reads.
                           c = nodeF.GetAttribute("r1")
                           m = nodeF.GetAttribute("c1")
                           n = nodeF.GetAttribute("bt")
                           '//自动上报时，如果不能上报，则不提交数据
                           tmpCs = getValForXml(ArrV, t, c, m, hasError, errSheetNo, errSpec, needChkDataType, n)


                           '//只要有一个数据可以上报, 就可以上报AllodCellIsNull=True
                           '//非文本框(n<>1)时,不能有null,但可以有""
                           '////文本框时可以有null,但不能有""
                           '///多选时全0为null
                           If Not n = 1 And Not tmpCs = "" Or n = 1 And Not tmpCs = "0" And Not tmpCs = "" Then
                               ' A field counts as filled if it is non-empty. For bt=1, "0" is
                               ' treated as empty too. So "0" fills a bt=2 field but leaves a bt=1
                               ' field empty.
                               allCellIsNull = False
                           ElseIf needChkNull And nodeF.GetAttribute("nn") = 1 Then
                               nullInfo &= "," & c.ToString & ":" & m.ToString
                           End If
                           ' Each empty required ("nn"=1) field adds one error record at once.
                           ' Only the first error sets errSheetNo, so it keeps the 0-based sheet
                           ' of the earliest failure. errSpec must be a list whenever needChkNull
                           ' is True.
                           If needChkNull And nodeF.GetAttribute("nn") = 1 And Not (Not n = 1 And Not tmpCs = "" Or n = 1 And Not tmpCs = "0" And Not tmpCs = "") Then
                               If hasError = False Then
                                   hasError = True
                                   errSheetNo = t
                               End If
                               err = New Hashtable
                               err.Add("t", t)
                               err.Add("r", c)
                               err.Add("c", m)
                               err.Add("err", "*")
                               If nodeF.GetAttribute("pp") <> "" Then
                                   err.Add("pp", nodeF.GetAttribute("pp"))
                               End If
                               errSpec.Add(err)
                           End If
                           ' Fields are matched by their "i" within the row, so a merged table
                           ' overwrites the value of an existing field instead of adding a second
                           ' one.
                           moFld = rN.SelectSingleNode("f[@i='" & cPath & "']")
                           If moFld Is Nothing Then
                               moFld = dd.CreateElement("f")
                               rN.AppendChild(moFld)
                               With moFld
                                   .SetAttribute("i", nodeF.GetAttribute("i"))
                                   '//下面seton=0是因为seton不是行列,它表示是隐藏而已，与行列无关 
                                   .SetAttribute("s", IIf(nodeF.GetAttribute("s") = -1 Or nodeF.GetAttribute("s") = -3, 0, nodeF.GetAttribute("s")))
                                   .SetAttribute("bt", n)
                               End With
                           End If
                           ' In print mode, getValByStyle fills fmt with the styled text for the
                           ' value. Fields whose "s" is -3 get an empty "txt".
                           If useForPrint Then
                               moFormat.getValByStyle(cPath, tmpCs, fmt)
                               If nodeF.GetAttribute("s") = "-3" Then '//录入范围
                                   moFld.SetAttribute("txt", "")
                               Else
                                   moFld.SetAttribute("txt", fmt)
                               End If
                               ' Picture-type fields (bt=6) also receive their position and source
                               ' through SetShapeInfoForPrint, using the 0-based sheet index.
                               If n = 6 Then SetShapeInfoForPrint(moFld, t, c, m)
                           End If
                           ' Date fields are stored as numbers from PubWeb.dateToNum. If the
                           ' conversion is not numeric, "v" is left unset, or keeps a value
                           ' written by an earlier merged table.
                           If n = 3 And IsDate(tmpCs) Then
                               tmpCs = PubWeb.dateToNum(tmpCs)
                               If IsNumeric(tmpCs) Then moFld.SetAttribute("v", tmpCs)
                           Else
                               moFld.SetAttribute("v", tmpCs)
                           End If
                       Next
                       nodeR.SetAttribute("rn", 1)
                   ' For type 2, entries run from row r1 to r2 with each field's column fixed. For
                   ' type 3, entries run from column c1 to c2 with each field's row fixed.
                   Case 2, 3
                       r = nodeT.GetAttribute("r1")
                       j = nodeT.GetAttribute("c1")
                       i = 0
                       allCellIsNull = True
                       If preT = 2 Then
                           nn = nodeT.GetAttribute("r2") - r
                       Else
                           nn = nodeT.GetAttribute("c2") - j
                       End If
                       ' The loop runs nn+1 times, one entry per row or column. For example, r1=5
                       ' and r2=9 give entries for rows 5 to 9.
                       For ii As Integer = 0 To nn
                           allCellIsNull = True
                           ' i indexes the output row to fill. Existing rows are reused in order,
                           ' and new ones are appended once they run out.
                           If i > nodeR.ChildNodes.Count - 1 Then
                               nu = True
                               rN = dd.CreateElement("r")
                               nodeR.AppendChild(rN)
                               rN.SetAttribute("n", ii + 1)
                           Else
                               nu = False
                               rN = nodeR.ChildNodes.Item(i)
                               rN.SetAttribute("n", ii + 1)
                           End If
                           i += 1
                           If preT = 2 Then
                               c = r + ii
                           Else
                               m = j + ii
                           End If
                           For Each nodeF In nodeT.ChildNodes
                               cPath = nodeF.GetAttribute("i")
                               ' The fixed coordinate comes from each field: its column for row
                               ' layouts, its row for column layouts.
                               If preT = 2 Then m = nodeF.GetAttribute("c1") Else c = nodeF.GetAttribute("r1")
                               n = nodeF.GetAttribute("bt")

                               tmpCs = getValForXml(ArrV, t, c, m, hasError, errSheetNo, errSpec, needChkDataType, n)

                               If Not n = 1 And Not tmpCs = "" Or n = 1 And Not tmpCs = "0" And Not tmpCs = "" Then
                                   allCellIsNull = False
                               ElseIf needChkNull And nodeF.GetAttribute("nn") = 1 Then
                                   nullInfo &= "," & c.ToString & ":" & m.ToString
                                   nullInfo &= ":"
                                   If nodeF.GetAttribute("pp") <> "" Then
                                       nullInfo &= nodeF.GetAttribute("pp")

                                   End If
                               End If
                               ' moFld is looked up only on reused rows. For new rows every field
                               ' is created fresh.
                               If Not nu Then moFld = rN.SelectSingleNode("f[@i='" & cPath & "']")
                               If moFld Is Nothing Or nu Then
                                   moFld = dd.CreateElement("f")
                                   rN.AppendChild(moFld)
                                   With moFld
                                       .SetAttribute("i", nodeF.GetAttribute("i"))
                                       .SetAttribute("s", IIf(nodeF.GetAttribute("s") = -1 Or nodeF.GetAttribute("s") = -3, 0, nodeF.GetAttribute("s")))

                                       .SetAttribute("bt", n)
                                   End With
                               End If
                               If useForPrint Then
                                   moFormat.getValByStyle(cPath, tmpCs, fmt)
                                   If nodeF.GetAttribute("s") = "-3" Then '//录入范围
                                       moFld.SetAttribute("txt", "")
                                   Else
                                       moFld.SetAttribute("txt", fmt)
                                   End If
                                   If n = 6 Then SetShapeInfoForPrint(moFld, t, c, m)
                               End If
                               If n = 3 And IsDate(tmpCs) Then
                                   tmpCs = PubWeb.dateToNum(tmpCs)
                                   If IsNumeric(tmpCs) Then moFld.SetAttribute("v", tmpCs)
                               Else
                                   moFld.SetAttribute("v", tmpCs)
                               End If

                           Next
                           ' "nu"=1 marks an entry where no field holds data under the bt-aware
                           ' emptiness rule above.
                           If allCellIsNull Then
                               rN.SetAttribute("nu", 1)
                           Else
                               rN.SetAttribute("nu", 0)
                           End If

                           ' A new entry with no data is removed and i is stepped back, so only
                           ' filled entries remain. "n" still records the original position. If
                           ' entries 1 and 3 have data and entry 2 is blank, the output keeps n=1
                           ' and n=3, and rn=2.
                           If allCellIsNull And nu Then
                               nodeR.RemoveChild(rN)
                               i -= 1
                           End If

                           ' Missing required fields are reported only for entries that hold some
                           ' data, so a completely blank row raises no error. Each collected
                           ' "row:col:pp" item becomes one error record.
                           If needChkNull And Not allCellIsNull And Not nullInfo = "" Then
                               If hasError = False Then
                                   hasError = True
                                   errSheetNo = t
                               End If
                               nullInfo = nullInfo.Substring(1)
                               For n = 0 To UBound(nullInfo.Split(","))
                                   err = New Hashtable
                                   err.Add("t", t)
                                   err.Add("r", Split(nullInfo.Split(",")(n), ":")(0))
                                   err.Add("c", Split(nullInfo.Split(",")(n), ":")(1))
                                   err.Add("err", "*")
                                   If Split(nullInfo.Split(",")(n), ":")(2) <> "" Then
                                       err.Add("pp", Split(nullInfo.Split(",")(n), ":")(2))
                                   End If
                                   errSpec.Add(err)
                               Next

                           End If
                           nullInfo = ""
                       Next
                       ' When every entry was blank and removed, the last detached row is
                       ' re-appended as a placeholder with n=1 and nu=1, and rn is set to 0.
                       If i = 0 Then
                           rN.SetAttribute("n", 1)
                           If Not rN Is Nothing Then
                               nodeR.AppendChild(rN)
                           End If
                           nodeR.SetAttribute("rn", 0)

                       Else
                           nodeR.SetAttribute("rn", i)
                       End If
                   ' In a cross table, the hm=0 field is the data grid whose r1/c1 is the origin.
                   ' hm=1 is a row header and hm=2 is a column header.
                   Case 4
                       nodeF = nodeT.SelectSingleNode("f[@hm=0]")
                       nr = nodeR.GetAttribute("rn1")
                       nc = nodeR.GetAttribute("rn2")
                       r = nodeF.GetAttribute("r1")
                       j = nodeF.GetAttribute("c1")
                       i = 0
                       errNotNull = False
                       ' One "r" is made per grid cell, row by row, so rn1=3 and rn2=2 give six
                       ' entries numbered 1 to 6. Each entry's "x" and "y" are its sheet row and
                       ' column.
                       For ii As Integer = 0 To nr - 1
                           For jj As Integer = 0 To nc - 1
                               allCellIsNull = True
                               nodeHNotNull = True
                               If i > nodeR.ChildNodes.Count - 1 Then
                                   nu = True
                                   rN = dd.CreateElement("r")
                                   nodeR.AppendChild(rN)
                                   rN.SetAttribute("n", i + 1)
                               Else
                                   nu = False
                                   rN = nodeR.ChildNodes.Item(i)
                                   rN.SetAttribute("n", i + 1)

                               End If
                               i += 1
                               rN.SetAttribute("x", ii + r)
                               rN.SetAttribute("y", jj + j)
                               For Each nodeF In nodeT.ChildNodes
                                   cPath = nodeF.GetAttribute("i")
                                   n = nodeF.GetAttribute("bt")
                                   ' The data field reads the grid cell itself. The row header
                                   ' keeps the grid row but uses its own column, and the column
                                   ' header keeps the grid column but uses its own row.
                                   Select Case nodeF.GetAttribute("hm")
                                       Case 0
                                           c = r + ii
                                           m = j + jj
                                       Case 1
                                           c = r + ii
                                           m = nodeF.GetAttribute("c1")
                                       Case 2
                                           c = nodeF.GetAttribute("r1")
                                           m = j + jj
                                   End Select
                                   tmpCs = getValForXml(ArrV, t, c, m, hasError, errSheetNo, errSpec, needChkDataType, n)

                                   ' allCellIsNull tracks only the data field, while nodeHNotNull
                                   ' becomes False once any field, headers included, holds a
                                   ' value.
                                   If ((Not n = 1 And Not tmpCs = "" Or n = 1 And Not tmpCs = "0" And Not tmpCs = "")) _
                                       And nodeF.GetAttribute("hm") = 0 Then
                                       allCellIsNull = False

                                   End If
                                   If Not n = 1 And Not tmpCs = "" Or n = 1 And Not tmpCs = "0" And Not tmpCs = "" Then
                                       nodeHNotNull = False
                                   ElseIf needChkNull And nodeF.GetAttribute("nn") = 1 Then
                                       tPath = c.ToString & ":" & m.ToString & ":" & nodeF.GetAttribute("pp")
                                       ' A header cell is shared by many grid cells, so an empty
                                       ' required header is added only if rowNullInfo does not
                                       ' already hold the same "row:col:pp" item.
                                       If ("," & rowNullInfo & ",").IndexOf("," & tPath & ",") < 0 Then nullInfo &= "," & tPath

                                       ' errNotNull is reset only once per table. After one empty
                                       ' required data cell, later cells' missing items are also
                                       ' kept.
                                       If nodeF.GetAttribute("hm") = 0 Then
                                           errNotNull = True
                                       End If
                                   End If
                                   If nu Then nodeH = Nothing Else nodeH = rN.SelectSingleNode("f[@i='" & cPath & "']")
                                   If nodeH Is Nothing Or nu Then
                                       nodeH = dd.CreateElement("f")
                                       rN.AppendChild(nodeH)
                                       With nodeH
                                           .SetAttribute("i", nodeF.GetAttribute("i"))
                                           .SetAttribute("s", IIf(nodeF.GetAttribute("s") = -1 Or nodeF.GetAttribute("s") = -3, 0, nodeF.GetAttribute("s")))
                                           .SetAttribute("bt", n)
                                       End With
                                   End If
                                   If useForPrint Then
                                       moFormat.getValByStyle(cPath, tmpCs, fmt)
                                       If nodeF.GetAttribute("s") = "-3" Then '//录入范围
                                           nodeH.SetAttribute("txt", "")
                                       Else
                                           nodeH.SetAttribute("txt", fmt)
                                       End If
                                   End If
                                   If n = 3 And IsDate(tmpCs) Then
                                       tmpCs = PubWeb.dateToNum(tmpCs)
                                       If IsNumeric(tmpCs) Then nodeH.SetAttribute("v", tmpCs)
                                   Else
                                       nodeH.SetAttribute("v", tmpCs)
                                   End If

                               Next
                               If nodeHNotNull = True Then
                                   rN.SetAttribute("nu", 1)
                               Else
                                   rN.SetAttribute("nu", 0)
                               End If
                               ' A cell's missing items are kept only if its data cell is filled
                               ' or an empty required data cell was already seen.
                               If needChkNull And (Not allCellIsNull Or errNotNull) And Not nullInfo = "" Then
                                   rowNullInfo &= nullInfo
                               End If
                               nullInfo = ""

                           Next
                       Next

                       ' Cross-table errors are emitted once after the whole grid, one Hashtable
                       ' per "row:col:pp" item. An empty pp leaves out the "pp" key.
                       If Not rowNullInfo = "" Then
                           If hasError = False Then
                               hasError = True
                               errSheetNo = t
                           End If
                           rowNullInfo = rowNullInfo.Substring(1)
                           For n = 0 To UBound(rowNullInfo.Split(","))
                               err = New Hashtable
                               err.Add("t", t)
                               err.Add("r", Split(rowNullInfo.Split(",")(n), ":")(0))
                               err.Add("c", Split(rowNullInfo.Split(",")(n), ":")(1))
                               err.Add("err", "*")
                               If Split(rowNullInfo.Split(",")(n), ":")(2) <> "" Then
                                   err.Add("pp", Split(rowNullInfo.Split(",")(n), ":")(2))
                               End If
                               errSpec.Add(err)


                           Next

                       End If
                       ' Cross-table entries are never removed, so rn equals rn1 times rn2.
                       nodeR.SetAttribute("rn", i)
               End Select

           Next
           ' The print helpers run only after the whole data tree is built. They receive the
           ' finished root and the requested sheet number.
           If useForPrint Then
               Me.print_cutSheet(moTpRoot, rTmp, sh)
               Me.makeRcXml_getCellNotInFld(ArrV, sh)
           End If
           ' For example, the default output looks like rc > d > t(i, rn) > r(n, nu) > f(i, s, bt,
           ' v), while topTagIsRc=False returns just the d element.
           If topTagIsRc Then
               shareRc = dd.CreateElement("rc")
               shareRc.AppendChild(rTmp)
               Return shareRc.OuterXml
           Else
               Return rTmp.OuterXml
           End If


       End Function

#End Region
       ''' <summary>
       ''' Copies a picture cell's source and area from the cell Hashtable ArrV(sh)(r)(c) onto the
       ''' print field. Cells whose "s" is below editStyle.cantEdit are left unchanged. The sheet is
       ''' written back 1-based, and the end row and column come from the spans. For example, r=4
       ''' with rowSpan 3 gives r1=4 and r2=6, and with no colSpan c2 equals c1.
       ''' </summary>
       Private Sub SetShapeInfoForPrint(ByVal vNode As XmlElement, ByVal sh As Integer, ByVal r As Long, ByVal c As Long)
           Dim cellInfo As Hashtable = ArrV(sh)(r)(c)
           If cellInfo("s") < editStyle.cantEdit Then Return
           With vNode
               .SetAttribute("src", cellInfo("src"))
               .SetAttribute("sh", sh + 1)
               .SetAttribute("r1", r)
               .SetAttribute("c1", c)
               If Not cellInfo.ContainsKey("rowSpan") Then
                   .SetAttribute("r2", r)
               Else
                   .SetAttribute("r2", r + cellInfo("rowSpan") - 1)
               End If

               If Not cellInfo.ContainsKey("colSpan") Then
                   .SetAttribute("c2", c)
               Else
                   .SetAttribute("c2", c + cellInfo("colSpan") - 1)
               End If
           End With
       End Sub
   End Class
