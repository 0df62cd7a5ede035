' Builds an XML string of cell values from the template tree moTpRoot and the data read through
' getValForXml, and can also collect errors for required fields that are empty. Each template
' sheet element 't' becomes a 't' element under a new 'd' root. That element holds 'r' record
' elements, whose 'f' children carry field id, style, data type and value. The sheet's 's'
' attribute picks the layout: 1 gives one record, 2 or 3 give records repeated down rows or across
' columns, and 4 gives a grid of records. Errors return through the ByRef hasError, errSheetNo and
' errSpec arguments. With useForPrint, fields also get formatted text before print_cutSheet and
' makeRcXml_getCellNotInFld run.
Imports System.Xml

Partial Public Class BaseBook

    ''' <summary>
    ''' hasError is set once and errSheetNo keeps the zero-based index of the first sheet that
    ''' raised an error. Each error appended to errSpec is a Hashtable with keys t (sheet), r, c,
    ''' err set to "*", and pp only when the template field has a non-empty pp attribute.
    ''' </summary>
    Public Function makeRcXml(Optional ByVal moTpRootOld As XmlElement = Nothing, Optional ByVal topTagIsRc As Boolean = True, Optional ByVal needChkNull As Boolean = False, Optional ByVal needChkDataType As Boolean = False, Optional ByRef hasError As Boolean = False, Optional ByRef errSheetNo As Integer = -1, Optional ByRef errSpec As ArrayList = Nothing, Optional ByRef useForPrint As Boolean = False, Optional ByRef sh As Integer = -1, Optional ByVal mRm As System.Resources.ResourceManager = Nothing) As String

        ' Without a template tree there is nothing to walk, so the caller gets an empty string
        ' instead of XML.
        If moTpRoot Is Nothing Then Return String.Empty

        Dim shN As Integer
        Dim rIdx As Integer
        Dim cIdx As Integer
        Dim dataType As Integer
        Dim shType As Integer

        Dim moTpRootRC As XmlElement
        Dim moTpSheetRC As XmlElement
        Dim moTpRowRC As XmlElement
        Dim moTpRcRC As XmlElement = Nothing
        Dim moTpCellRC As XmlElement = Nothing
        Dim f As XmlElement
        Dim rn As String
        Dim shCode As String
        Dim r As Integer
        Dim c As Integer
        Dim val As String
        Dim err_r As String
        Dim rightVal As Integer
        Dim newRow As Boolean = False
        Dim errStr As String = ""
        Dim errStrAll As String = ""
        Dim chkIsNull As Boolean = True
        Dim chkIsNull2 As Boolean = True
        Dim printVal As String

        Dim moTpDRC As XmlDocument
        Dim rNs As Integer
        Dim oSheetEles As XmlNodeList
        Dim y0 As Integer
        Dim x0 As Integer
        Dim x As Integer
        Dim y As Integer
        Dim move1 As String
        Dim xmN As XmlElement
        Dim errRc0 As Hashtable
        Dim aData As Object
        Dim errRc As Hashtable
        Dim hasNullChk As Boolean
        Dim aData2 As Object
        Dim errRc2 As Hashtable

        moTpDRC = New XmlDocument

        rn = ""
        printVal = ""

        ' In print mode with a sheet number, only the ts/t elements whose sh attribute equals sh
        ' are processed. Otherwise GetElementsByTagName returns every 't' descendant in document
        ' order.
        If (useForPrint AndAlso sh <> -1) = False Then
            '取第一个sheet
            oSheetEles = moTpRoot.GetElementsByTagName("t")
        Else
            oSheetEles = moTpRoot.SelectNodes("ts/t[@sh=" & sh & "]")
        End If
        ' The root is cleared right before the test, so each call builds a fresh 'd' element. A
        ' sheet element is therefore reused only when two template sheets share the same i code.
        moTpRootRC = Nothing
        If moTpRootRC Is Nothing Then
            moTpRootRC = moTpDRC.CreateElement("d")
            newRow = True
        End If

        For Each t As XmlElement In oSheetEles
            errStr = ""
            ' The template's sh attribute is one-based, so sh="3" gives shN 2. That index is
            ' passed to getValForXml and recorded in errors.
            shN = CInt(CDbl(t.GetAttribute("sh")) - 1)
            shType = CInt(t.GetAttribute("s"))
            shCode = t.GetAttribute("i")

            moTpSheetRC = moTpRootRC.SelectSingleNode("t[@i='" & shCode & "']")
            If moTpSheetRC Is Nothing Then
                newRow = True
            Else
                newRow = False
                ' For grid sheets, rn1 and rn2 are refreshed on a reused sheet element as well,
                ' because the type 4 branch reads them back as the grid height and width.
                If shType = 4 Then
                    moTpRowRC = t.SelectSingleNode("f[@hm=1]")
                    moTpSheetRC.SetAttribute("rn1", CType(moTpRowRC.GetAttribute("r2"), Long) - CType(moTpRowRC.GetAttribute("r1"), Long) + 1)
                    moTpRowRC = t.SelectSingleNode("f[@hm=2]")
                    moTpSheetRC.SetAttribute("rn2", CType(moTpRowRC.GetAttribute("c2"), Long) - CType(moTpRowRC.GetAttribute("c1"), Long) + 1)
                End If
            End If

            If newRow Then
                moTpSheetRC = moTpDRC.CreateElement("t")
                moTpRootRC.AppendChild(moTpSheetRC)
                moTpSheetRC.SetAttribute("i", shCode)
                If shType = 4 Then
                    moTpRowRC = t.SelectSingleNode("f[@hm=1]")
                    ' rn1 is the row span of the hm=1 field and rn2 the column span of the hm=2
                    ' field. For example, r1=3 and r2=6 give rn1 = 6 - 3 + 1 = 4.
                    moTpSheetRC.SetAttribute("rn1", CType(moTpRowRC.GetAttribute("r2"), Long) - CType(moTpRowRC.GetAttribute("r1"), Long) + 1)
                    moTpRowRC = t.SelectSingleNode("f[@hm=2]")
                    moTpSheetRC.SetAttribute("rn2", CType(moTpRowRC.GetAttribute("c2"), Long) - CType(moTpRowRC.GetAttribute("c1"), Long) + 1)
                End If
            End If

            '先判断第一行是否为空
            If shType = 1 Then
                ' A single-record sheet has exactly one 'r' element. The first existing child is
                ' reused, otherwise one with n=1 is created.
                If newRow = False And moTpSheetRC.ChildNodes.Count > 0 Then
                    moTpRcRC = moTpSheetRC.FirstChild
                Else
                    newRow = True
                    moTpRcRC = moTpDRC.CreateElement("r")
                    moTpRcRC.SetAttribute("n", 1)
                    moTpSheetRC.AppendChild(moTpRcRC)
                End If


                For Each f In t.ChildNodes
                    rn = f.GetAttribute("i")
                    rIdx = CInt(f.GetAttribute("r1"))
                    cIdx = CInt(f.GetAttribute("c1"))
                    dataType = CInt(f.GetAttribute("bt"))
                    ' Each field is read at its own fixed r1/c1 position, since this layout has no
                    ' repetition.
                    val = getValForXml(ArrV, shN, rIdx, cIdx, hasError, errSheetNo, errSpec, needChkDataType, dataType)

                    '判断第一行是否为空，有写行的数据，这个行都为空行时，不读取
                    If ((dataType <> 1 And val <> "") Or (dataType = 1 And val <> "0" And val <> "")) Then
                        '第一行非空
                        chkIsNull = False
                    Else
                        '当需要检查空行及空行存在时，记录下空行位置
                        If needChkNull And CDbl(f.GetAttribute("nn")) = 1 Then
                            errStr = errStr & "," & rIdx.ToString & ":" & cIdx.ToString
                        End If
                    End If

                    ' For single-record sheets, each empty required field (nn=1) goes straight
                    ' into errSpec, whatever the rest of the record holds.
                    If needChkNull And CDbl(f.GetAttribute("nn")) = 1 And Not (((dataType <> 1 And val <> "") Or (dataType = 1 And val <> "0" And val <> ""))) Then
                        If hasError = False Then
                            hasError = True
                            errSheetNo = shN
                        End If
                        errRc0 = New Hashtable
                        errRc0.Add("t", shN)
                        errRc0.Add("r", rIdx)
                        errRc0.Add("c", cIdx)
                        errRc0.Add("err", "*")
                        If f.GetAttribute("pp") <> "" Then
                            errRc0.Add("pp", f.GetAttribute("pp"))
                        End If
                        errSpec.Add(errRc0)
                    End If
                    ' The cell is looked up by field id inside the record, so a reused record
                    ' keeps its 'f' element and only its txt and v are overwritten.
                    moTpCellRC = moTpRcRC.SelectSingleNode("f[@i='" & rn & "']")
                    If moTpCellRC Is Nothing Then
                        moTpCellRC = moTpDRC.CreateElement("f")
                        moTpRcRC.AppendChild(moTpCellRC)
                        With moTpCellRC
                            .SetAttribute("i", f.GetAttribute("i"))
                            ' Style codes -1 and -3 are stored as 0 and any other code is copied
                            ' as is. IIf evaluates both branches, so the s attribute must parse as
                            ' a number.
                            .SetAttribute("s", IIf(CDbl(f.GetAttribute("s")) = -1 Or CDbl(f.GetAttribute("s")) = -3, 0, f.GetAttribute("s")))
                            .SetAttribute("bt", dataType)
                        End With
                    End If

                    If useForPrint Then
                        moFormat.getValByStyle(rn, val, printVal)
                        ' In print mode a field with style -3 gets empty text even though its
                        ' value is still stored in v below.
                        If f.GetAttribute("s") = "-3" Then
                            moTpCellRC.SetAttribute("txt", "")
                        Else
                            moTpCellRC.SetAttribute("txt", printVal)
                        End If
                        If dataType = 6 Then
                            SetShapeInfoForPrint(moTpCellRC, shN, rIdx, cIdx)
                        End If
                    End If

                    ' Dates in type 3 fields are stored as numbers via PubWeb.dateToNum. If the
                    ' conversion does not give a numeric string, v is left as it was, which means
                    ' absent on a new cell. Non-date type 3 values are stored unchanged.
                    If dataType = 3 And IsDate(val) Then
                        val = PubWeb.dateToNum(val)
                        If IsNumeric(val) Then moTpCellRC.SetAttribute("v", val)
                    Else
                        moTpCellRC.SetAttribute("v", val)
                    End If
                Next

                ' rn records the number of records in the sheet, which is always one for this
                ' layout.
                moTpSheetRC.SetAttribute("rn", 1)

            ElseIf shType = 2 Or shType = 3 Then
                r = CInt(t.GetAttribute("r1"))
                c = CInt(t.GetAttribute("c1"))
                rNs = 0
                chkIsNull = True
                If shType = 2 Then
                    ' rightVal is the last offset, and the loop includes it. Rows r1=5 and r2=7
                    ' give rightVal 2 and three records, read from rows 5, 6 and 7.
                    rightVal = (CDbl(t.GetAttribute("r2")) - r)
                Else
                    rightVal = (CDbl(t.GetAttribute("c2")) - c)
                End If

                For rs As Integer = 0 To rightVal
                    chkIsNull = True
                    ' rNs counts the records kept so far. It indexes an existing 'r' child to
                    ' reuse, and when it passes the last child a new record is appended.
                    If rNs > moTpSheetRC.ChildNodes.Count - 1 Then
                        newRow = True
                        moTpRcRC = moTpDRC.CreateElement("r")
                        moTpSheetRC.AppendChild(moTpRcRC)
                        moTpRcRC.SetAttribute("n", rs + 1)

                    Else
                        newRow = False
                        moTpRcRC = moTpSheetRC.ChildNodes(rNs)
                        moTpRcRC.SetAttribute("n", rs + 1)
                    End If
                    rNs = rNs + 1
                    If shType = 2 Then
                        ' Type 2 moves the row with the record and takes each field's column from
                        ' c1. Type 3 moves the column and takes the row from r1.
                        rIdx = r + rs
                    Else
                        cIdx = c + rs
                    End If
                    For Each f In t.ChildNodes
                        rn = f.GetAttribute("i")
                        If shType = 2 Then
                            cIdx = CInt(f.GetAttribute("c1"))
                        Else
                            rIdx = CInt(f.GetAttribute("r1"))
                        End If
                        dataType = CInt(f.GetAttribute("bt"))
                        val = getValForXml(ArrV, shN, rIdx, cIdx, hasError, errSheetNo, errSpec, needChkDataType, dataType)

                        If ((dataType <> 1 And val <> "") Or (dataType = 1 And val <> "0" And val <> "")) Then
                            '此行非空行
                            chkIsNull = False
                        Else
                            '记录空行
                            If needChkNull And CDbl(f.GetAttribute("nn")) = 1 Then
                                ' Each pending entry has the form ",row:col:pp", with pp possibly
                                ' empty. This keeps three parts per entry for the split below.
                                errStr = errStr & "," & rIdx.ToString & ":" & cIdx.ToString
                                errStr = errStr & ":"
                                If f.GetAttribute("pp") <> "" Then
                                    errStr = errStr & f.GetAttribute("pp")
                                End If
                            End If
                        End If

                        ' For a new record no lookup is made, so the test below always creates a
                        ' fresh 'f' element. For a reused record a missing field is added.
                        If Not newRow Then moTpCellRC = moTpRcRC.SelectSingleNode("f[@i='" & rn & "']")
                        If moTpCellRC Is Nothing Or newRow Then
                            moTpCellRC = moTpDRC.CreateElement("f")
                            moTpRcRC.AppendChild(moTpCellRC)
                            With moTpCellRC
                                .SetAttribute("i", f.GetAttribute("i"))
                                .SetAttribute("s", IIf(CDbl(f.GetAttribute("s")) = -1 Or CDbl(f.GetAttribute("s")) = -3, 0, f.GetAttribute("s")))
                                .SetAttribute("bt", dataType)
                            End With
                        End If

                        If useForPrint Then
                            Me.moFormat.getValByStyle(rn, val, printVal)
                            If f.GetAttribute("s") = "-3" Then
                                moTpCellRC.SetAttribute("txt", "")
                            Else
                                moTpCellRC.SetAttribute("txt", printVal)
                            End If
                            If dataType = 6 Then
                                SetShapeInfoForPrint(moTpCellRC, shN, rIdx, cIdx)
                            End If
                        End If

                        If dataType = 3 And IsDate(val) Then
                            val = PubWeb.dateToNum(val)
                            If IsNumeric(val) Then moTpCellRC.SetAttribute("v", val)
                        Else
                            moTpCellRC.SetAttribute("v", val)
                        End If
                    Next
                    ' nu marks a record in which no field had a filled value.
                    If chkIsNull Then
                        moTpRcRC.SetAttribute("nu", 1)
                    Else
                        moTpRcRC.SetAttribute("nu", 0)
                    End If


                    '当关连行无任何数时，将此关连行删除
                    If chkIsNull And newRow Then
                        moTpSheetRC.RemoveChild(moTpRcRC)
                        rNs = rNs - 1
                    End If

                    ' Empty required fields are reported only when the record has at least one
                    ' filled value, so a fully blank record raises no error.
                    If needChkNull And chkIsNull = False And errStr <> "" Then
                        If hasError = False Then
                            hasError = True
                            errSheetNo = shN
                        End If
                        ' The leading comma is dropped before splitting. ",5:2:,5:4:note" gives
                        ' "5:2:", which yields r 5, c 2 and no pp, and "5:4:note", which yields pp
                        ' "note".
                        errStr = errStr.Substring(1)
                        aData = errStr.Split(",")
                        For rm As Integer = 0 To UBound(CType(aData, Object))
                            errRc = New Hashtable
                            errRc.Add("t", shN)
                            errRc.Add("r", Split(aData(rm), ":")(0))
                            errRc.Add("c", Split(aData(rm), ":")(1))
                            errRc.Add("err", "*")
                            If Split(aData(rm), ":")(2) <> "" Then
                                errRc.Add("pp", Split(aData(rm), ":")(2))
                            End If
                            errSpec.Add(errRc)
                        Next
                    End If

                    ' Pending entries are cleared for every record, so entries from one record
                    ' never carry into the next.
                    errStr = ""
                Next
                ' When every record was blank and removed, the last removed record is appended
                ' back with n=1 as a placeholder, and rn is set to 0.
                If rNs = 0 Then
                    moTpRcRC.SetAttribute("n", 1)
                    If Not (moTpRcRC Is Nothing) Then moTpSheetRC.AppendChild(moTpRcRC)
                    moTpSheetRC.SetAttribute("rn", 0)
                Else
                    moTpSheetRC.SetAttribute("rn", rNs)
                End If
            ElseIf shType = 4 Then

                ' The hm=0 field gives the grid origin, and every grid cell becomes one record.
                f = t.SelectSingleNode("f[@hm=0]")
                ' These values come from rn1 and rn2 written above, so they must be set before
                ' this branch runs.
                y0 = CInt(moTpSheetRC.GetAttribute("rn1"))
                x0 = CInt(moTpSheetRC.GetAttribute("rn2"))

                r = CInt(f.GetAttribute("r1"))
                c = CInt(f.GetAttribute("c1"))
                rNs = 0
                hasNullChk = False

                ' y walks the rows and x the columns, and records are numbered row by row. A 4 by
                ' 3 grid yields records n=1 to 12.
                For y = 0 To y0 - 1
                    For x = 0 To x0 - 1
                        chkIsNull = True
                        chkIsNull2 = True
                        If rNs > moTpSheetRC.ChildNodes.Count - 1 Then
                            newRow = True
                            moTpRcRC = moTpDRC.CreateElement("r")
                            moTpSheetRC.AppendChild(moTpRcRC)
                            moTpRcRC.SetAttribute("n", rNs + 1)
                        Else
                            newRow = False
                            moTpRcRC = moTpSheetRC.ChildNodes(rNs)
                            moTpRcRC.SetAttribute("n", rNs + 1)
                        End If
                        rNs = rNs + 1
                        ' The record's x attribute holds the sheet row and y holds the sheet
                        ' column.
                        moTpRcRC.SetAttribute("x", y + r)
                        moTpRcRC.SetAttribute("y", x + c)
                        For Each f In t.ChildNodes
                            rn = f.GetAttribute("i")
                            dataType = CInt(f.GetAttribute("bt"))

                            move1 = f.GetAttribute("hm")
                            ' With origin r=3, c=2 and y=1, x=2, an hm 0 field reads (4,4). An hm
                            ' 1 field with c1=1 reads (4,1), and an hm 2 field with r1=1 reads
                            ' (1,4).
                            If move1 = "0" Then
                                rIdx = r + y
                                cIdx = c + x
                            ElseIf move1 = "1" Then
                                rIdx = r + y
                                cIdx = CInt(f.GetAttribute("c1"))
                            ElseIf move1 = "2" Then
                                rIdx = CInt(f.GetAttribute("r1"))
                                cIdx = c + x
                            End If

                            val = getValForXml(ArrV, shN, rIdx, cIdx, hasError, errSheetNo, errSpec, needChkDataType, dataType)
                            ' chkIsNull looks only at hm=0 fields, while chkIsNull2 below counts a
                            ' filled value in any field of the record.
                            If ((dataType <> 1 And val <> "") Or (dataType = 1 And val <> "0" And val <> "")) And CDbl(f.GetAttribute("hm")) = 0 Then
                                '此行非空行
                                chkIsNull = False
                            End If

                            If (dataType <> 1 And val <> "") Or (dataType = 1 And val <> "0" And val <> "") Then
                                '移动范围内：只要存在一个数，就不删除
                                chkIsNull2 = False
                            Else
                                '记录空行
                                If needChkNull And CDbl(f.GetAttribute("nn")) = 1 Then
                                    err_r = rIdx.ToString & ":" & cIdx.ToString

                                    ' A position already listed in errStrAll is skipped. Row and
                                    ' column header cells read by hm 1 and hm 2 fields recur
                                    ' across the grid, and this way they are reported only once
                                    ' after they are first kept.
                                    If ("," & errStrAll).IndexOf("," & err_r & ":") < 0 Then
                                        errStr = errStr & "," & err_r & ":" & f.GetAttribute("pp")
                                    End If
                                    ' hasNullChk is cleared once per sheet, so after the first
                                    ' empty required hm=0 field, later records also keep their
                                    ' pending entries.
                                    If CDbl(f.GetAttribute("hm")) = 0 Then
                                        hasNullChk = True
                                    End If
                                End If
                            End If
                            If Not newRow Then moTpCellRC = moTpRcRC.SelectSingleNode("f[@i='" & rn & "']")
                            If newRow Or moTpCellRC Is Nothing Then
                                moTpCellRC = moTpDRC.CreateElement("f")
                                moTpRcRC.AppendChild(moTpCellRC)
                                With moTpCellRC
                                    .SetAttribute("i", f.GetAttribute("i"))
                                    .SetAttribute("s", IIf(CDbl(f.GetAttribute("s")) = -1 Or CDbl(f.GetAttribute("s")) = -3, 0, f.GetAttribute("s")))
                                    .SetAttribute("bt", dataType)
                                End With
                            End If

                            If useForPrint Then
                                moFormat.getValByStyle(rn, val, printVal)
                                If f.GetAttribute("s") = "-3" Then
                                    moTpCellRC.SetAttribute("txt", "")
                                Else
                                    moTpCellRC.SetAttribute("txt", printVal)
                                End If
                            End If

                            If dataType = 3 And IsDate(val) Then
                                val = PubWeb.dateToNum(val)
                                If IsNumeric(val) Then moTpCellRC.SetAttribute("v", val)
                            Else
                                moTpCellRC.SetAttribute("v", val)
                            End If
                        Next

                        ' In grid sheets nu follows chkIsNull2, and records are never removed
                        ' here, however empty they are.
                        If chkIsNull2 Then
                            '20091211 修改查询时报错
                            moTpRcRC.SetAttribute("nu", 1)
                        Else
                            '20091211 修改查询时报错
                            moTpRcRC.SetAttribute("nu", 0)
                        End If

                        ' A record's entries are kept when it has a filled hm=0 value or an empty
                        ' required hm=0 field has been seen. Otherwise they are dropped by the
                        ' reset below.
                        If needChkNull And (chkIsNull = False Or hasNullChk) And errStr <> "" Then
                            errStrAll = errStrAll & errStr
                        End If
                        errStr = ""
                    Next
                Next

                ' Errors for grid sheets are gathered over the whole grid and turned into errSpec
                ' entries once, after the loops end.
                If errStrAll <> "" Then
                    If hasError = False Then
                        hasError = True
                        errSheetNo = shN
                    End If
                    ' Entries here are "row:col:pp" with pp possibly empty, so each split has
                    ' three parts.
                    errStrAll = errStrAll.Substring(1)
                    aData2 = errStrAll.Split(",")
                    For rm As Integer = 0 To UBound(CType(aData2, Object))
                        errRc2 = New Hashtable
                        errRc2.Add("t", shN)
                        errRc2.Add("r", Split(aData2(rm), ":")(0))
                        errRc2.Add("c", Split(aData2(rm), ":")(1))

                        errRc2.Add("err", "*")
                        If Split(aData2(rm), ":")(2) <> "" Then
                            errRc2.Add("pp", Split(aData2(rm), ":")(2))
                        End If

                        errSpec.Add(errRc2)
                    Next

                End If

                ' Because no grid record is removed, rn equals rn1 times rn2.
                moTpSheetRC.SetAttribute("rn", rNs)

            End If
        Next

        ' Both print steps run after every sheet has been built and receive the selected sheet
        ' number sh.
        If useForPrint Then
            Me.print_cutSheet(Me.moTpRoot, moTpRootRC, sh)

            Me.makeRcXml_getCellNotInFld(Me.ArrV, sh)
        End If

        ' The result is either <rc><d>…</d></rc> or the bare 'd' element. Each 't' inside carries
        ' i and rn, and its 'r' records hold 'f' fields with i, s, bt, v and, when printing, txt.
        If topTagIsRc Then
            xmN = moTpDRC.CreateElement("rc")
            xmN.AppendChild(moTpRootRC)
            Return xmN.OuterXml
        Else
            Return moTpRootRC.OuterXml
        End If
    End Function


End Class
