' Applies a posted rule set to a workbook held in the session and answers with JSON describing
' what changed. Page_Init fetches the session's book table, and Page_Load picks one book by the
' "k" query key, rebuilds a BaseBook over it with the posted cell data, writes posted input values
' into the rules' input XML and runs Rules.Rule_Apply. After a successful run it refreshes charts
' whose source ranges touch changed cells and collects conditional formats for those cells, unless
' the rules asked for a recalculation. Every path except one early failure ends at RTN, which
' saves the book to the session and writes the JSON reply.
Imports System.Data.SqlClient
Imports System.Xml
Imports ESWeb10.ESWeb10.inc

Partial Public Class RequestUrl_applyRules
    Inherits ESBasePage
    Dim msT As String
    Dim miSh, miR, miC As Integer
    Dim moBaseBook As BaseBook
    Dim mbHasError As Boolean = False
    Dim miErrNum As Integer = -1
    Dim msErrMsg As String = "error"
    Dim thisBookKey As String
    Dim mhBookDatas As Hashtable
    ''' <summary>
    ''' Page_Load indexes this table by the "k" key, so it has to be loaded during Init, before Load
    ''' runs.
    ''' </summary>
    Protected Sub Page_Init1(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init

        mhBookDatas = Session("bookDatas")

    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Dim sRes As String
        Dim bOps As Boolean
        Dim bRCal As Boolean
        Dim sChartIds As String
        Dim arrChartId As ArrayList
        Dim sDebug As String
        Dim hasOp As Hashtable
        If Session("conn") Is Nothing Then
            mbHasError = True
            miErrNum = 60
            msErrMsg = mRm.GetString("S00272")
        Else
            sRes = "{isOk:false,errNum:-29,errMsg:'error'}"
            bOps = False
            bRCal = False
            sChartIds = ""
            arrChartId = New ArrayList
            sDebug = ""
            Try
                thisBookKey = Request.QueryString.Item("k")
                ' A missing or unknown key throws here, and the outer Catch reports it as error
                ' 239.
                If Not mhBookDatas.ContainsKey(thisBookKey) Then Throw New Exception(mRm.GetString("S00643"))
            moBaseBook = New BaseBook(thisConn, mhBookDatas(thisBookKey), True)
            moBaseBook.moArrV = mainFunc.joinClnArrvToSession(Request.Form("data"), Me.Page, thisBookKey)
            msT = Request.Form("t")
            ' The sheet number is the text of "t" from its fifth character onward, plus one; for
            ' example, a value whose tail is "2" gives 3.
            miSh = CInt(CDbl(msT.Substring(4, msT.Length - 4)) + 1)
            miR = Request.Form("r")
            miC = Request.Form("c")
            Dim rules As String = Request.Form("rules")
            Dim input As String = Request.Form("input")
            Dim arrInput, arrRslt
            Dim sSheetId As String
            Dim sVarName As String
            Dim sValue As String
            Dim xmlDoc As New XmlDocument
            Dim itmI As Integer
            Dim xmlOneInputXarName As XmlElement
            Dim allInputVarsRoot As XmlElement
            ' Falls back to an empty element when the book has no rules input XML, so the input
            ' loop below finds no matches and changes nothing.
            Try
                If Not moBaseBook.moRulesInputsRoot Is Nothing Then
                    allInputVarsRoot = moBaseBook.moRulesInputsRoot
                Else
                    allInputVarsRoot = xmlDoc.CreateElement("allInputVars")
                End If
            Catch ex As Exception
                ' Returns straight away and skips RTN, so neither the session save nor the JSON
                ' reply below happens on this path.
                errDebug(Me, -1922, ex.Message)
                Return
            End Try
            ' "input" holds "sheetId,varName,value" entries separated by semicolons. An entry with
            ' fewer than three fields throws and ends as error 239, and entries with an empty
            ' value are skipped.
            If input <> "" Then
                arrInput = Split(input, ";")
                For itmI = 0 To UBound(arrInput)
                    arrRslt = Split(arrInput(itmI), ",")
                    sSheetId = arrRslt(0)
                    sVarName = arrRslt(1)
                    sValue = arrRslt(2)
                    If sValue <> "" Then
                        ' Names or ids that contain an apostrophe are skipped because they would
                        ' break the quoted XPath literals. For example, variable "rate" on sheet
                        ' "1" matches the InputVar with name='rate' whose parent InputVars has
                        ' id='1'.
                        If InStr(sVarName, "'") = 0 AndAlso InStr(sSheetId, "'") = 0 Then
                            xmlOneInputXarName = allInputVarsRoot.SelectSingleNode("InputVars/InputVar[@name='" & sVarName & "' and ../@id='" & sSheetId & "']")
                            If Not xmlOneInputXarName Is Nothing Then
                                xmlOneInputXarName.InnerText = sValue
                            End If
                        End If
                    End If
                Next
            End If
            Dim brules As New Rules
            ' Runs the rules in "manualApply" mode against the updated inputs. On failure, the
            ' Rules object's error number and text become the reply, and the book is still saved
            ' at RTN. The flags bOps and bRCal, passed into the call, steer the rest of the path.
            If Not brules.Rule_Apply("manualApply", rules, allInputVarsRoot, thisConn, mRm,
                                     moBaseBook, bOps, bRCal) Then
                miErrNum = brules.errNumber
                msErrMsg = brules.errDesc
                mbHasError = True
                GoTo Rtn
            End If

            sDebug = moBaseBook.moDebug.Message

            ' Operation data is fetched only when ops were flagged and no recalculation was
            ' requested.
            If Not bRCal And bOps Then
                hasOp = localDB.getOpsHash(thisConn.conn, moBaseBook.BookProp.kk)
            End If

            ' A recalculation request skips chart and format work, and the reply then carries
            ' "expand" instead of results.
            If bRCal Then
                GoTo Rtn
            End If
            'figure if need show charts; need cache chart xml in chart source mothed.
            Dim ncharts As XmlElement = moBaseBook.moTpRoot.GetElementsByTagName("charts").Item(0)
            Dim hsaCharts As New Hashtable
            Dim xmlChart As XmlElement
            Dim iCount As Integer = 0
            ' iCount is the number of children under the first "charts" element. Because hsaCharts
            ' starts empty, the test below passes only when there are charts and changed cells.
            If Not ncharts Is Nothing Then iCount = ncharts.ChildNodes.Count
            If moBaseBook.ArrVResult.Count > 0 And hsaCharts.Count < iCount Then
                Dim oneItem
                Dim iSheetId, iR, iC As Integer
                Dim selcharts As XmlNodeList
                Dim chartNo As String
                Dim bRe As Boolean
                For Each oneItem In moBaseBook.ArrVResult
                    ' Result sheet indexes are zero-based while chart items use one-based sheet
                    ' numbers, hence the +1.
                    iSheetId = oneItem("t") + 1
                    iR = oneItem("r")
                    iC = oneItem("c")
                    ' Selects charts that have a type-0 item covering the cell. For example, cell
                    ' t=0, r=5, c=3 matches an item with sheet=1, r1=2, r2=10, c1=1, c2=4.
                    selcharts = ncharts.SelectNodes("chart[descendant::item[@type=0 and @sheet=" & iSheetId & " and @r1<=" & iR & " and @r2>=" & iR & " and @c1<=" & iC & " and @c2>=" & iC & "]]")
                    For Each xmlChart In selcharts
                        chartNo = xmlChart.GetAttribute("no")
                        ' hsaCharts keeps each chart number once, so a chart that covers several
                        ' changed cells is rebuilt only once.
                        If Not hsaCharts.ContainsKey(chartNo) Then
                            hsaCharts.Add(chartNo, chartNo)
                            bRe = chartCLs.setChart(xmlChart, moBaseBook.ArrV) '4live use default
                            If bRe Then
                                ' Only charts that setChart reports as rebuilt are returned, with
                                ' ids of the form "chartImg" + sheet + "_" + number.
                                arrChartId.Add("chartImg" + xmlChart.GetAttribute("sheet") + "_" + xmlChart.GetAttribute("no"))
                            End If
                            If hsaCharts.Count >= iCount Then
                                Exit For
                            End If
                        End If
                    Next
                    ' Once every chart has been seen, no later cell can add one, so both loops
                    ' stop.
                    If hsaCharts.Count >= iCount Then
                        Exit For
                    End If
                Next
            End If
            'append cond fmt.
            Dim hasFmtRng As New Hashtable
            Dim allRoot As XmlElement = moBaseBook.moFcsAllRoot
            ' Without conditional format definitions there is nothing to add, so control jumps to
            ' the reply.
            If allRoot Is Nothing OrElse allRoot.ChildNodes.Count = 0 Then GoTo Rtn
            If moBaseBook.ArrVResult.Count > 0 Then
                Dim oneItem
                Dim iSheetId, iR, iC As Integer
                For Each oneItem In moBaseBook.ArrVResult
                    iSheetId = oneItem("t") + 1
                    iR = oneItem("r")
                    iC = oneItem("c")
                    ' The same hasFmtRng table is passed for every changed cell and is then
                    ' handed, if it holds anything, to appFmtCondition together with the book's
                    ' mhResult.
                    moBaseBook.moCalculator.getFmtConditionByParam(allRoot, iSheetId, iR, iC, hasFmtRng)
                Next
            End If
            If hasFmtRng.Count > 0 Then
                moBaseBook.moCalculator.appFmtCondition(hasFmtRng, moBaseBook.mhResult)
            End If

        Catch ex As Exception
            ' Any exception in the block above ends here as error 239 with its message, and
            ' control then falls through to RTN.
            mbHasError = True
            miErrNum = 239
            msErrMsg = ex.Message
        End Try
        End If

' Reached on success, on errors and on early exits; the book, when it was open, is saved back to
' the session each time.
RTN:

        ' moBaseBook is Nothing when the session had no connection or the book failed to build, so
        ' nothing is saved in those cases.
        If moBaseBook IsNot Nothing Then SaveBookToSession(Me, moBaseBook)

        Dim hasResult As New Hashtable

        ' The reply always has isOk and debug. On error it adds errNum and errMsg; otherwise it
        ' adds either expand, or res with optional ops and charts.
        hasResult.Add("isOk", Not mbHasError)

        If mbHasError Then
            hasResult.Add("errNum", miErrNum)
            hasResult.Add("errMsg", msErrMsg)
        Else
            If bRCal Then
                hasResult.Add("expand", True)
            Else
                hasResult.Add("res", moBaseBook.ArrVResult)
                If bOps Then hasResult.Add("ops", hasOp)
                If arrChartId.Count > 0 Then
                    'from 3.6, we just return value.
                    hasResult.Add("charts", arrChartId)
                End If
            End If
        End If
        hasResult.Add("debug", sDebug)

        sRes = toJson(hasResult)
        ' The xh-id header is derived from the request headers by getXHID and sent back with the
        ' reply.
        Response.AppendHeader("xh-id", mainFunc.getXHID(Request.Headers))
        Response.Write(sRes)
        Response.Flush()

        ' Response.End stops the page after the flushed JSON, so nothing else is rendered.
        Response.End()
        Response.Close()
    End Sub


End Class
