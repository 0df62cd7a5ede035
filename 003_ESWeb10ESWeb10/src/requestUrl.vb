Imports Microsoft.VisualBasic
Imports System.Web.UI.Page
Imports System.Xml
Imports ESCore11
Imports ESCommon
Imports ESWeb10.ESWeb10.inc
Imports ESWeb10.Resources
Imports System.Web.HttpContext

Public Class RequestUrl_expendForm
    Inherits ESBasePage

#Region "  variables  "
    Private mbHasError As Boolean = False
    Private miErrNum As Integer = -1
    Private msErrMsg As String = "error"
    Private thisBookKey As String
    Private mhBookDatas As Hashtable
    Private moBaseBook As BaseBook
    Private mArrResult As New ArrayList
    Private iFillRows As Integer
    Private sParams, sCS, sCR, sCC, sAddNum As String  '当前触发时的单元格属性
#End Region

#Region "  Initial   "


    Protected Sub Page_Init1(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init


        If Not Session("bookDatas") Is Nothing Then
            mhBookDatas = CType(Session("bookDatas"), Hashtable)
        Else
            mhBookDatas = New Hashtable
        End If
    End Sub


#End Region

#Region " getFillUrl "
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("conn") Is Nothing Then
            mbHasError = True
            miErrNum = 64
            msErrMsg = mRm.GetString("S00272")
            makeResult()
        Else
            Dim bHasError As Boolean = False
            Try
                thisBookKey = Request.QueryString("k")
                ' The Hashtable indexer returns Nothing for a key that is not present, so an
                ' unknown "k" reaches the BaseBook constructor as Nothing rather than failing at
                ' this lookup.
                moBaseBook = New BaseBook(thisConn, mhBookDatas(thisBookKey), False)

                Dim type As String = "r"
                sParams = Request.Form("data")
                sCS = Request.Form("cs")
                sCR = Request.Form("cr")
                sCC = Request.Form("cc")
                sAddNum = Request.Form("num")
                iFillRows = Request.Form("fillnum")

                Dim sFlds As String = Request.Form("flds")

                ' Finds the field node whose sheet and cell block contain the clicked cell. For
                ' example, cs "0", cr "5" and cc "3" build the filter sh='1' and r1<=5<=r2 and
                ' c1<=3<=c2. If nothing matches, tsNode is Nothing and the next line throws, which
                ' is reported as error 239.
                Dim tsNode As XmlElement = moBaseBook.moTsNode.SelectSingleNode("t/f[@sh='" & (CDbl(sCS) + 1) & "' and @r1<=" & CInt(sCR) & " and " & CInt(sCR) & "<=@r2 and @c1<=" & CInt(sCC) & " and " & CInt(sCC) & "<=@c2 ]")
                Dim tgR2 As Integer = CInt(tsNode.GetAttribute("r2"))
                Dim refNode As XmlElement = tsNode.ParentNode()

                ' The parent node's "s" attribute selects the direction. When it is 3, or when it
                ' is 4 and the field has hm="2", the form grows by columns and the end column c2
                ' replaces r2. In all other cases it grows by rows.
                If CDbl(refNode.GetAttribute("s")) = 3 Then
                    type = "c"
                    tgR2 = CInt(tsNode.GetAttribute("c2")) ' 固定列的时候，交换变量
                ElseIf CDbl(refNode.GetAttribute("s")) = 4 AndAlso tsNode.GetAttribute("hm") = "2" Then
                    type = "c"
                    tgR2 = CInt(tsNode.GetAttribute("c2"))
                End If
                ' The edge handed to expandForm is one less than the matched end. For example,
                ' r2="10" is passed as 9.
                tgR2 = tgR2 - 1

                moBaseBook.expandForm(type, CLng(sAddNum), tgR2, refNode, True, False)

                Dim sCalc As New ArrayList
                ' Merges the posted cell values into the book's value list after the expansion, so
                ' the posted values sit in the enlarged layout. The cells that joinClnArrV adds to
                ' sCalc become the input for working out which formulas must be recalculated.
                moBaseBook.moArrV = joinClnArrV(moBaseBook.moArrV, sParams, False, Nothing, sCalc, True, moBaseBook)

                '------------------生成需要计算的单元格数组------------------------
                '此处不能再赋值mArrResult，否则会改变做需求
                moBaseBook.moCalculator.getNeedCalCellsByArrParam(sCalc, moBaseBook.mhFormulaCells)
                ' Formulas are recalculated only when the calculator has flagged that some are
                ' needed, so a fill that touches no formula cells skips this step.
                If moBaseBook.NeedCalFormulas Then
                    moBaseBook.CalFormulas()
                End If

                '----------------进行扩充后运算等操作和验证公式进行验证---------##

                Dim sRules As String = ""
                ' Validation runs only when GetRules leaves sRules non-empty for the posted field
                ' list in "flds".
                Rules.GetRules(sRules, sFlds, moBaseBook.moTsNode)
                If sRules.Length > 0 Then
                    Dim theRules As New Rules
                    Dim fillRows As Integer
                    ' fillRows holds the sheet number (cs plus one), not a row count. The count of
                    ' filled rows is iFillRows.
                    fillRows = CDbl(sCS) + 1
                    Dim intR1, intR2, intC1, intC2 As Integer
                    intR1 = CInt(sCR)
                    intR2 = intR1
                    intC1 = CInt(sCC)
                    intC2 = intC1
                    ' Widens the checked block by the filled count along the expansion direction.
                    ' For example, type "r" with cr 4 and fillnum 3 checks rows 4 to 6 in column
                    ' cc.
                    If type = "r" Then
                        intR2 = intR1 + iFillRows - 1
                    Else
                        intC2 = intC1 + iFillRows - 1
                    End If
                    ' A failed rule check only records the error and does not throw. The book is
                    ' still saved to the session below, and the response carries the rule's error
                    ' number and description.
                    If Not theRules.Rule_Apply("manualFill", sRules, Nothing, thisConn, mRm, moBaseBook, False, False, False, fillRows, intR1, intC1, intR2, intC2) Then
                        miErrNum = theRules.errNumber
                        msErrMsg = theRules.errDesc
                        mbHasError = True

                    End If
                End If
            Catch ex As Exception
                mbHasError = True
                miErrNum = 239
                msErrMsg = ex.Message
                ' makeResult ends the response, and the Return keeps the book from being saved
                ' after an exception.
                makeResult()
                Return
            End Try

            ' Reached whenever no exception occurred, so the expanded and recalculated book
            ' replaces the session copy even if a rule check failed.
            Call SaveBookToSession(Me, moBaseBook)
            makeResult()

        End If
    End Sub
    ''' <summary>
    ''' Builds the JSON reply for the expand request. Success carries isOk together with the expand
    ''' and expandForm flags, and failure carries errNum and errMsg. The xh-id header echoes the
    ''' value that getXHID derives from the request headers. Response.End stops the page, so nothing
    ''' runs after this call.
    ''' </summary>
    Private Sub makeResult()
        Dim sJS As String = "{isOk:false,errNum:-29,errMsg:'error'}"
        Dim result As New Hashtable
        result.Add("isOk", Not mbHasError)
        If mbHasError Then
            result.Add("errNum", miErrNum)
            result.Add("errMsg", msErrMsg)
        Else
            result.Add("expand", True)
            result.Add("expandForm", True)
        End If
        sJS = toJson(result, False)

        Response.AppendHeader("xh-id", getXHID(Request.Headers))
        Response.Write(sJS)
        Response.Flush()
        Response.End()
        Response.Close()
        Return
    End Sub
#End Region
End Class

''' <summary>
''' 获取图表的返回值
''' </summary>
Public Class getChart
    Inherits ESBasePage
#Region "  variables  "
    Private mArrv As ArrayList
    Private mbHasError As Boolean = False
    Private miErrNum As Integer = 0
    Private msErrMsg As String = ""
    Dim thisBookData As BookData
    Private thisBookKey As String
    Private mhBookDatas As Hashtable
#End Region

#Region "  Initial   "


    Protected Sub Page_Init1(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init


        ' Unlike RequestUrl_expendForm, there is no fallback here. A missing session table leaves
        ' mhBookDatas as Nothing, and the later key lookup throws inside the Try, which reports
        ' -84.
        mhBookDatas = CType(Session("bookDatas"), Hashtable)

    End Sub


#End Region


    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sJS As String = "{isOk:false,errNum:-51,errMsg:'error'}"
        Dim result As New Hashtable
        ' With no connection, an error reply is written and Response.End stops the request before
        ' the Try block runs.
        If Session("conn") Is Nothing Then
            result.Add("isOk", False)
            result.Add("errNum", -2)
            result.Add("errMsg", mRm.GetString("S00272"))

            sJS = toJson(result, False)

            Response.AppendHeader("xh-id", getXHID(Request.Headers))
            Response.Write(sJS)
            Response.Flush()
            Response.End()
            Response.Close()
        End If
        Try

            thisBookKey = Request.QueryString("k")
            thisBookData = mhBookDatas(thisBookKey)
            Dim chartPath As String = Request.Form("p") '得到要更新的图表路径
            Dim chartType As String = Request.Form("t")
            Dim strv As String = Request.Form("data") '得到字符串的值

            ' Turns the posted "data" string into the value list and stores it back in the session
            ' under the book key. updateChart later reads mArrv.
            mArrv = joinClnArrvToSession(strv, Page, thisBookKey, False) '将string转化为arraylist
            ' 上面已经将前台的clnArrv更新并放在session中

            If chartPath = "" Or chartType = "" Then
                mbHasError = True
                miErrNum = -69
                msErrMsg = "未指定图表类型或路径。"
            Else
                ' Keeps only the file name after the last "/" and places it in the server's chart
                ' folder. For example, "/a/chart/x.png?1" becomes the mapped chart folder plus
                ' "\x.png?1", and the next step strips the trailing "?1".
                chartPath = Server.MapPath("../chart") & "\" & chartPath.Substring(chartPath.LastIndexOf("/") + 1) '得到图表所在路径
                If Right(chartPath, 2) = "?1" Then '去掉解决chart控件缓存问题使用的"?1"
                    chartPath = Left(chartPath, chartPath.Length - 2)
                End If
                Dim s As String
                ' chartType must parse as an integer. A non-numeric "t" throws here and is
                ' reported as -84.
                If Not updateChart(chartPath, Integer.Parse(chartType), s) Then
                    mbHasError = True
                Else
                    mbHasError = False
                End If
            End If
        Catch ex As Exception
            mbHasError = True
            miErrNum = -84
            msErrMsg = ex.Message
        End Try
        ' When updateChart returns False without setting its own error, the reply carries errNum 0
        ' and an empty errMsg.
        result.Add("isOk", Not mbHasError)
        If mbHasError Then
            result.Add("errNum", miErrNum)
            result.Add("errMsg", msErrMsg)

        End If
        sJS = toJson(result, False)

        Response.AppendHeader("xh-id", getXHID(Request.Headers))
        Response.Write(sJS)
        Response.Flush()
        Response.End()
        Response.Close()
    End Sub



    ''' <summary>
    ''' Loads the decrypted template XML and finds the chart element whose fileName equals the
    ''' mapped path, then writes the new chart type into it and hands it to setChart with the posted
    ''' values. It returns False when there is no charts node, when that node is empty, or when no
    ''' chart matches. It returns True once setChart completes without throwing.
    ''' </summary>
    Private Function updateChart(ByVal filePath As String, ByVal chartType As Integer, ByVal s As String) As Boolean
        Dim xmlDoc As New Xml.XmlDocument
        xmlDoc.LoadXml(Decrypt(thisBookData.TpXml, esSec_op.Tpxml))
        Dim oRoot As XmlElement = xmlDoc.DocumentElement
        '~~~~~~~~~~~~~由路径在clnArrv中查找，并更新值
        Dim oCharts As XmlElement = oRoot.GetElementsByTagName("charts").Item(0)

        If oCharts Is Nothing Then

        ElseIf oCharts.ChildNodes.Count = 0 Then
            '首次保存，无需解密，无需更新session
        Else

            Dim chart As XmlElement = Nothing
            For Each oNode As XmlNode In oCharts.ChildNodes
                Dim oChart As XmlElement = TryCast(oNode, XmlElement)
                ' The match is an exact string comparison against the full server path built in
                ' Page_Load. A fileName stored in any other form is never found.
                If oChart IsNot Nothing AndAlso oChart.Name = "chart" AndAlso oChart.GetAttribute("fileName") = filePath Then
                    chart = oChart
                    Exit For
                End If
            Next

            If chart Is Nothing Then
                '首次，还没设定过的图表点击，加在应该加的位置，并按顺序排列
                Return False

            End If

            ' Throws if the chart element has no chartType child, and that exception is outside
            ' the inner Try, so Page_Load reports it as -84.
            chart.SelectSingleNode("chartType").InnerText = chartType ' 更新图表类型
            Try

                updateChart = setChart(chart, mArrv)
                updateChart = True

            Catch ex As Exception
                mbHasError = True
                miErrNum = -89
                msErrMsg = ex.Message
                Return False

            End Try
        End If
    End Function

End Class


Public Class getDataForFpMatch
    Inherits ESBasePage

#Region "  variables  "
    Private mbHasError As Boolean = False
    Private miErrNum As Integer = -1
    Private msErrMsg As String = "error"
    Private mArrV As ArrayList
    Dim thisBookData As BookData
    Private thisBookKey As String
    Private mhBookDatas As Hashtable
    ''' <summary>
    ''' Holds the fingerprint-match settings returned to the client. ToHash turns them into the
    ''' Hashtable that toJson serialises under "fpData".
    ''' </summary>
    Private Structure FpData
        Public needMatchFp As Boolean
        Public rtnTypeOnFpMatched As Integer
        Public rtnOnFpMatched As String
        Public users As String
        Public fpTmps As String
        Public rtnOnFpMatchFail As String

        ''' <summary>
        ''' The bInit argument is ignored. Every string starts empty and needMatchFp starts False,
        ''' while rtnTypeOnFpMatched keeps its default of 0.
        ''' </summary>
        Public Sub New(ByVal bInit As Boolean)
            needMatchFp = False : rtnOnFpMatched = "" : users = "" : fpTmps = "" : rtnOnFpMatchFail = ""
        End Sub
        Public Function ToHash() As Hashtable
            Dim rt As New Hashtable

            rt.Add("needMatchFp", needMatchFp)
            rt.Add("rtnTypeOnFpMatched", rtnTypeOnFpMatched)
            rt.Add("rtnOnFpMatched", rtnOnFpMatched)
            rt.Add("users", users)
            rt.Add("fpTmps", fpTmps)
            rt.Add("rtnOnFpMatchFail", rtnOnFpMatchFail)

            Return rt
        End Function
    End Structure
#End Region

#Region "  Initial   "


    Protected Sub Page_Init1(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init


        mhBookDatas = CType(Session("bookDatas"), Hashtable)

    End Sub
#End Region

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' sc is only returned when no error occurred, so its defaults never reach the client on
        ' the failure path.
        Dim sc As New FpData(False)

        If Session("conn") Is Nothing Then
            mbHasError = True
            miErrNum = 64
            msErrMsg = mRm.GetString("S00272")
        Else
            Try
                thisBookKey = Request.QueryString("k")
                thisBookData = mhBookDatas(thisBookKey)
                Dim bk As BaseBook = New BaseBook(thisConn, mhBookDatas(thisBookKey), False)

                Dim clnV As String = Request.Form("data") '得到字符串的值
                mArrV = joinClnArrvToSession(clnV, Page, thisBookKey, False)

                ' "t" arrives as a zero-based sheet index and is raised by one to the sheet number
                ' that GetFldWithPosition takes.
                Dim iSheet As Integer = CInt(CDbl(Request.Form("t")) + 1)
                Dim iRow As Integer = CInt(Request.Form("r"))
                Dim iCol As Integer = CInt(Request.Form("c"))

                Dim fld As xlField = bk.GetFldWithPosition(CInt(iSheet), iRow, iCol)
                ' A book with wftId 0 treats the same-directory scope as the Rtf scope.
                If bk.BookProp.wftId = 0 AndAlso fld.ScopeOfFpMatch = ESCore11.CESEnum_ScopeOfFpMatch.es_SOF_sameDir Then
                    ' 流式下认为单场景
                    fld.ScopeOfFpMatch = ESCore11.CESEnum_ScopeOfFpMatch.es_SOF_Rtf
                End If

                Dim curEsFld As ESCore11.ESxlField = bk.EsTables.Item(fld.Parent.LocalName).Fields.Item(fld.LocalName)
                Dim sRtfValueByRef As String = ""
                ' With the usingRtf scope, the match is keyed by the value of another field, and
                ' RtfIdForFpMatch identifies that field. Its cell is located from its table style.
                ' TS uses the field's own first cell. HZ uses the clicked row with the field's
                ' column. VT uses the field's row with the clicked column. Any other style throws.
                If fld.ScopeOfFpMatch = ESCore11.CESEnum_ScopeOfFpMatch.es_SOF_usingRtf Then
                    Debug.Assert(fld.RtfIdForFpMatch > 0)
                    Dim rtfFld As xlField = bk.Tables.GetFld(fld.RtfIdForFpMatch)
                    If (rtfFld Is Nothing) Then
                        Throw New System.Exception(res.S01020)  ' 没有找到为本字段采集指定的字段
                    End If

                    Dim rtfTb As xlTable = rtfFld.Parent
                    Dim rtfRng As xlRng = rtfFld.rng
                    Dim rtf_r, rtf_c As Long
                    If rtfTb.Style = ESCore11.CESEnum_TabStyle.es_TABSTYLE_TS Then
                        rtf_r = rtfRng.r1
                        rtf_c = rtfRng.c1
                    ElseIf rtfTb.Style = ESCore11.CESEnum_TabStyle.es_TABSTYLE_HZ Then
                        rtf_r = iRow
                        rtf_c = rtfRng.c1
                    ElseIf rtfTb.Style = ESCore11.CESEnum_TabStyle.es_TABSTYLE_VT Then
                        rtf_r = rtfRng.r1
                        rtf_c = iCol
                    Else
                        Throw New System.Exception(
                            rmFunc(mRm.GetString("S24579"),
                                   New String() {rtfFld.FldName}))
                    End If

                    rtfRng = Nothing
                    ' SheetId minus one converts the sheet number back to the zero-based index
                    ' that GetCellVal is called with here, mirroring the plus one applied to "t".
                    sRtfValueByRef = CStr(bk.GetCellVal(rtfTb.SheetId - 1, rtf_r, rtf_c, ""))
                    ' An empty reference value cannot key a match, so the request fails with
                    ' S24580 naming that field.
                    If (Len(sRtfValueByRef) = 0) Then
                        Throw New System.Exception(
                            rmFunc(mRm.GetString("S24580"),
                                   New String() {rtfFld.FldName}))
                    End If
                End If
                Dim sOldTmps As String = ""
                Dim sUsers As String = ""
                '得到此表指标可匹配的其他人填
                Dim iESM As ESCore11.ESM = New ESCore11.ESMClass
                iESM.connect(thisConn.m_state, Nothing, 1)
                ' GetFpTmp is given the field, the book's new-or-existing state, the work item id
                ' and the reference value. sUsers and sOldTmps are read afterwards as the users
                ' and stored templates for matching.
                If Not iESM.GetFpTmp(curEsFld,
                                     bk.BookProp.IsNew, bk.BookProp.WiId, sRtfValueByRef, sUsers, sOldTmps) Then
                    ' Err.Raise throws, so a failed lookup lands in the Catch below and is
                    ' reported as -107 with the ESM description.
                    Err.Raise(iESM.errNumber, , iESM.errDescription)
                End If

                sc.needMatchFp = True
                sc.rtnTypeOnFpMatched = fld.RtnTypeOnFpMatched
                ' Nothing values are turned into empty strings so the JSON always carries string
                ' fields.
                sc.rtnOnFpMatched = IIf(fld.RtnOnFpMatched Is Nothing, "", fld.RtnOnFpMatched)
                sc.users = sUsers
                sc.fpTmps = sOldTmps
                sc.rtnOnFpMatchFail = IIf(fld.RtnOnFpMatchFail Is Nothing, "", fld.RtnOnFpMatchFail)

            Catch ex As Exception
                mbHasError = True
                miErrNum = -107
                msErrMsg = ex.Message
            End Try
        End If

        Dim sJS As String = "{isOk:false,errNum:-29,errMsg:'error'}"
        Dim result As New Hashtable
        result.Add("isOk", Not mbHasError)
        If mbHasError Then
            result.Add("errNum", miErrNum)
            result.Add("errMsg", msErrMsg)
        Else
            result.Add("fpData", sc.ToHash)
        End If
        sJS = toJson(result, False)

        Response.AppendHeader("xh-id", getXHID(Request.Headers))
        Response.Write(sJS)
        Response.Flush()
        Response.End()
        Response.Close()
    End Sub
End Class

Public Class getDloadRtUrl
    Inherits ESBasePage

    Dim thisBookData As BookData
    Private mhBookDatas As Hashtable

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim result As New Hashtable
        Dim sJS As String = "{isOk:false,errNum:-2,errMsg:'error'}"
        ' Without a connection, the error reply is written and Response.End stops the page before
        ' the rest runs.
        If Session("conn") Is Nothing Then
            result.Add("isOk", False)
            result.Add("errNum", -2)
            result.Add("errMsg", mRm.GetString("S00272"))

            sJS = toJson(result, False)

            Response.AppendHeader("xh-id", getXHID(Request.Headers))
            Response.Write(sJS)
            Response.Flush()
            Response.End()
            Response.Close()
        End If
        ' An empty sTid ends the page with no JSON written at all, and the client skips it.
        If Request("sTid").Trim = "" Then
            '不报错，前台不提示 ，返回空，前台自动跳过
            Exit Sub

        End If
        Dim chartPath, virtualPath, sTmpFileName, urlName, sTmpPath As String
        chartPath = Server.MapPath("../chart")
        virtualPath = "../chart"
        Randomize()
        ' The temporary file name comes from the seconds-since-midnight timer followed by a random
        ' fraction, which lowers the chance that two requests write the same file.
        sTmpFileName = CStr(DateAndTime.Timer()) & CStr(Rnd())
        urlName = String.Empty
        sTmpPath = Server.MapPath("../chart") + "\"
        sTmpPath += sTmpFileName

        Dim oTmp As ESCore11.ESTmp = New ESCore11.ESTmpClass_2
        oTmp.conn(thisConn.m_state, Nothing)
        If Not oTmp.GetTmpFile(Request("sTid").Trim, sTmpPath, "", Nothing, Nothing, urlName, True, 1) Then
            ' On failure the error goes to errWindow.errDebug with &H80040000 subtracted from the
            ' number, and no JSON reply is written.
            errWindow.errDebug(Me, oTmp.errNumber - &H80040000, oTmp.errDescription, True)
            oTmp = Nothing
            Exit Sub
        End If
        oTmp = Nothing
        ' The value left in urlName after GetTmpFile is appended as the file extension. The reply
        ' URL is relative to the chart folder, for example "../chart/" followed by the timer, the
        ' random fraction, a dot and that value.
        sTmpFileName = sTmpFileName + "." + urlName
        Dim sRturl As String
        sRturl = virtualPath & "/" + sTmpFileName
        result.Add("isOk", True)
        result.Add("sRturl", sRturl)

        sJS = toJson(result, False)

        Response.AppendHeader("xh-id", getXHID(Request.Headers))
        Response.Write(sJS)
        Response.Flush()
        Response.End()
        Response.Close()
    End Sub

End Class

Public Class getExportUrl
    Inherits ESBasePage

    Private mhBookDatas As Hashtable


    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim result As New Hashtable
        Dim sJS As String = "{isOk:false,errNum:-2,errMsg:'error'}"
        If Session("conn") Is Nothing Then
            result.Add("isOk", False)
            result.Add("errNum", -2)
            result.Add("errMsg", mRm.GetString("S00272"))

            sJS = toJson(result, False)

            Response.AppendHeader("xh-id", getXHID(Request.Headers))
            Response.Write(sJS)
            Response.Flush()
            Response.End()
            Response.Close()
        End If
        Dim sExportID As String '要导出的tid
        Dim sExportPath As String '要导出到的路径
        sExportID = Request("sTid").Trim
        sExportPath = Request("sPath").Trim
        ' A missing sTid or sPath ends the page with no JSON reply. Request(...).Trim assumes both
        ' keys are present.
        If sExportID = "" Or sExportPath = "" Then
            '不报错，前台不提示 ，返回空，前台自动跳过
            Exit Sub
        End If
        '保存用户设定的导出路径
        If Request.Cookies("ESWeb1") Is Nothing OrElse Request.Cookies("ESWeb1")("userPath") = Nothing OrElse Request.Cookies("ESWeb1")("userPath") = "" Then
            Response.Cookies("ESWeb1")("userPath") = Server.UrlEncode(sExportPath)
            Response.Cookies("ESWeb1").Expires = DateTime.Now.AddYears(1)
        Else
            If Server.UrlDecode(Request.Cookies("ESWeb1")("userPath")).Equals(sExportPath) = False Then
                Response.Cookies("ESWeb1")("userPath") = Server.UrlEncode(sExportPath)
                Response.Cookies("ESWeb1").Expires = DateTime.Now.AddYears(1)
            End If
        End If
        Dim chartPath, sTmpFileName As String

        Randomize()
        sTmpFileName = CStr(DateAndTime.Timer()) & CStr(Rnd())
        Dim urlName As String = String.Empty

        chartPath = Server.MapPath("../chart") + "\"
        chartPath += sTmpFileName
        Dim sCurDir As String
        If Request.ServerVariables("SERVER_PORT") = "80" Then
            sCurDir = Request.Url.Scheme & "://" & Request.ServerVariables("SERVER_NAME") & Request.ServerVariables("URL")
        Else
            sCurDir = Request.Url.Scheme & "://" & Request.ServerVariables("SERVER_NAME") & ":" & Request.ServerVariables("SERVER_PORT") & Request.ServerVariables("URL")
        End If

        Dim oTmp As ESCore11.ESTmp = New ESCore11.ESTmpClass_2
        oTmp.conn(thisConn.m_state, Nothing)
        ' Unlike getDloadRtUrl, a failure here still produces a JSON reply, with the number
        ' reduced by &H80040000 in the same way.
        If Not oTmp.GetTmpFile(sExportID, chartPath, "", Nothing, Nothing, urlName, True, 1) Then
            result.Add("isOk", False)
            result.Add("errNum", oTmp.errNumber - &H80040000)
            result.Add("errMsg", oTmp.errDescription)
        Else
            sTmpFileName = sTmpFileName + "." + urlName
            Dim sRturl As String
            sRturl = sCurDir.ToLower.Replace("requesturl/getexporturl.aspx", "chart/" + sTmpFileName.ToLower)
            result.Add("isOk", True)
            result.Add("sRturl", sRturl) '返回图片地址
            ' sFileName keeps the original case of the file name, while the URL in sRturl is
            ' lowercased.
            result.Add("sFileName", sTmpFileName)
        End If
        oTmp = Nothing
        sJS = toJson(result, False)

        Response.AppendHeader("xh-id", getXHID(Request.Headers))
        Response.Write(sJS)
        Response.Flush()
        Response.End()
        Response.Close()
    End Sub

End Class
