Imports System.Text
Imports System.Xml

Public Class RequestUrl_requestCal
    Inherits ESBasePage

#Region "常规定义"
    '---定义sheet八方向度及sheet 个数
    Dim msT As String
    ''' <summary>
    ''' Sheet (1-based), row and column of the cell the client edited, read from form fields t, r
    ''' and c.
    ''' </summary>
    Dim miSh As Integer
    Dim miR As Integer
    Dim miC As Integer
    ''' <summary>
    ''' Error state filled by any failing step and reported in the JSON reply at the end of
    ''' Page_Load.
    ''' </summary>
    Dim mbHasError As Boolean = False
    Dim miErrNum As Integer = -1
    Dim msErrMsg As String = "error"
    ''' <summary>
    ''' Passed to Rule_Apply; set to False when the request is the second pass (useBy = "second").
    ''' </summary>
    Dim mbFirst As Boolean = True
#End Region

    Private thisBookKey As String
    ''' <summary>
    ''' Falls back to an empty table in Page_Init1, so a missing session entry turns into the
    ''' "unknown key" error 64 rather than a null reference.
    ''' </summary>
    Private mhBookDatas As Hashtable '当前服务器中的所有已经打开的书。
#Region "  基本设置  "
    ''' <summary>
    ''' Runs on Init, before Page_Load reads mhBookDatas.
    ''' </summary>
    Protected Sub Page_Init1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        If Session("bookDatas") IsNot Nothing Then
            mhBookDatas = Session("bookDatas")
        Else
            mhBookDatas = New Hashtable
        End If
    End Sub
#End Region
    Private moBaseBook As BaseBook
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim arvCharts As ArrayList
        Dim bHadOps As Boolean
        Dim bExpand As Boolean
        Dim mhOpId As Hashtable
        Dim sUseBy As String
        ' A missing connection is reported as error 64, and no book is built or saved.
        If Session("conn") Is Nothing Then
            mbHasError = True
            miErrNum = 64
            msErrMsg = mRm.GetString("S00272")
        Else
            '-----------------------------------
            bHadOps = False
            bExpand = False
            arvCharts = New ArrayList()
            sUseBy = ""
            Try
                thisBookKey = Request.QueryString("k")

                ' An unknown book key gives the same error 64 as a missing session; Exit Try skips
                ' straight to building the reply.
                If Not mhBookDatas.ContainsKey(thisBookKey) Then
                    mbHasError = True
                    miErrNum = 64
                    msErrMsg = mRm.GetString("S00272")
                    Exit Try
                End If
                moBaseBook = New BaseBook(thisConn, mhBookDatas.Item(thisBookKey), True) '传入参数是真，表示，自动对工作表中的“sheet”进行缓存。
                sUseBy = Request.Form("useBy")

                Dim bAutoCal As Boolean = False
                Dim bAutoForward As Boolean = False
                Dim bAutoCalCharts As Boolean = False
                Dim bAutoCFs As Boolean = False
                Dim bAutoDVs As Boolean = False
                ' Cell values sent by the client are merged into the session copy by
                ' joinClnArrvToSession and become the book's value array.
                moBaseBook.moArrV = inc.mainfunc.joinClnArrvToSession(Request.Form("data"), Me.Page, thisBookKey)

                ' The second pass only runs forward rules: no recalculation, and the chart,
                ' conditional-format and validation flags stay False.
                If sUseBy = "second" Then
                    mbFirst = False
                    bAutoCal = False
                    bAutoForward = True
                Else
                    ' auto is a bit mask: 1 recalculates, 2 runs forward rules, 4 redraws charts
                    ' on the edited cell, 8 checks its conditional formats, 16 its data
                    ' validation. For example auto = 5 gives recalculation and charts only. A
                    ' non-numeric value throws and ends as error 239.
                    Dim iAuto As Integer = CType(Request.Form("auto"), Integer)
                    bAutoCal = (iAuto And 1) = 1
                    bAutoForward = (iAuto And 2) = 2
                    bAutoCalCharts = (iAuto And 4) = 4
                    bAutoCFs = (iAuto And 8) = 8
                    bAutoDVs = (iAuto And 16) = 16
                End If
                ' t = 0 from the client means sheet 1 here.
                miSh = Request.Form("t") + 1 '前台传过来的是数组下标，需要加1.
                miR = Request.Form("r")
                miC = Request.Form("c")

                If bAutoCal Then
                    ' getNeedCalCellsByParam marks the formula cells that depend on the edited
                    ' cell in mhFormulaCells; CalFormulas runs only when some were marked.
                    moBaseBook.moCalculator.getNeedCalCellsByParam(miSh, miR, miC, moBaseBook.mhFormulaCells)
                    If moBaseBook.NeedCalFormulas Then
                        moBaseBook.CalFormulas()
                    End If
                End If
                If bAutoForward Then
                    Dim sRules As String = ""
                    Dim oCellNode As XmlElement
                    ' Finds the first f element under t whose sheet matches and whose r1..r2 and
                    ' c1..c2 range contains the edited cell; its rules attribute lists the rule
                    ' ids to run.
                    oCellNode = moBaseBook.moTsNode.SelectSingleNode("t/f[@sh='" & miSh & "' and @r1<=" & miR & " and @r2>=" & miR & " and @c1<=" & miC & " and @c2>=" & _
                                miC & "]")
                    If Not oCellNode Is Nothing AndAlso Not oCellNode.Attributes.GetNamedItem("rules") Is Nothing Then sRules = oCellNode.GetAttribute("rules")
                    If Not sRules = "" Then
                        Dim oRules As Rules

                        oRules = New Rules
                        ' On failure the rule's error number and text are reported, and charts,
                        ' formats and validation are skipped.
                        If Not oRules.Rule_Apply(sUseBy, sRules, Nothing, thisConn, mRm, moBaseBook, bHadOps, bExpand, mbFirst, miSh, miR, miC) Then
                            miErrNum = oRules.errNumber
                            msErrMsg = oRules.errDesc
                            mbHasError = True
                            Exit Try
                        End If
                        ' When rules performed operations without expanding, the operation ids for
                        ' the book's kk are read from the local database and returned under "ops".
                        If Not bExpand And bHadOps Then
                            mhOpId = localDB.getOpsHash(thisConn.conn, moBaseBook.BookProp.kk)
                        End If
                    End If
                End If
                ' An expansion result skips all chart, format and validation work; the reply then
                ' carries only the expand flag.
                If bExpand Then
                    Exit Try
                End If
                Dim nCharts As XmlNodeList
                Dim oCharts As XmlElement
                ' Only the first charts element is used; if there is none, iChartCount stays 0 and
                ' both chart passes are skipped.
                oCharts = moBaseBook.moTpRoot.GetElementsByTagName("charts").Item(0)
                '数组 已经统计到的图表编号
                Dim mhIndexCharts As Hashtable
                mhIndexCharts = New Hashtable
                '数组总一个有多少个图表,除了0开始
                Dim iChartCount As Integer = 0
                Dim t As Integer
                Dim r, c As Integer
                Dim oChart As XmlElement
                If Not oCharts Is Nothing Then
                    iChartCount = oCharts.ChildNodes.Count
                End If
                '判断没有重复制的图表  数组统计到 量=图表量值 停止
                If moBaseBook.ArrVResult.Count > 0 And mhIndexCharts.Count < iChartCount Then
                    For Each oArr As Object In moBaseBook.ArrVResult
                        t = oArr("t") + 1
                        r = oArr("r")
                        c = oArr("c")
                        '过滤所有可能得图.<chart sheet="0" x="0" y="0" type="4" r1="0" c1="0" rs="1" cs="4" title="ESC07.Book1.attMdlDesc" tBy="2" langId="2070" no="0"></chart>
                        nCharts = oCharts.SelectNodes("chart[descendant::item[@type=0 and @sheet=" & t & " and @r1<=" & r & " and @r2>=" & r & " and @c1<=" & c & " and @c2>=" & c & "]]")
                        For Each oChart In nCharts
                            Dim sno As String
                            sno = oChart.GetAttribute("no")
                            ' Each chart, keyed by its no attribute, is drawn at most once. With
                            ' three charts, both loops stop as soon as three distinct numbers have
                            ' been handled.
                            If Not mhIndexCharts.ContainsKey(sno) Then
                                mhIndexCharts.Add(sno, sno)
                                ' Only charts that setChart redraws are reported, as ids like
                                ' "chartImg0_2" for sheet attribute 0 and no 2.
                                If chartCLs.setChart(oChart, moBaseBook.ArrV) Then
                                    arvCharts.Add("chartImg" & oChart.GetAttribute("sheet") & "_" & oChart.GetAttribute("no"))
                                End If
                                If mhIndexCharts.Count >= iChartCount Then
                                    Exit For
                                End If
                            End If
                        Next
                        If mhIndexCharts.Count >= iChartCount Then
                            Exit For
                        End If
                    Next
                End If
                ' With bit 4 set, charts covering the edited cell itself are added too, skipping
                ' any already drawn from the changed values.
                If bAutoCalCharts And mhIndexCharts.Count < iChartCount Then
                    '求出需要切换的图表
                    nCharts = oCharts.SelectNodes("chart[descendant::item[@type=0 and @sheet=" & miSh & " and @r1<=" & miR & " and @r2>=" & miR & " and @c1<=" & miC & " and @c2>=" & miC & "]]")
                    For Each oChart In nCharts
                        Dim sno As String
                        sno = oChart.GetAttribute("no")
                        If Not mhIndexCharts.ContainsKey(sno) Then
                            mhIndexCharts.Add(sno, sno)
                            If chartCLs.setChart(oChart, moBaseBook.ArrV) Then
                                arvCharts.Add("chartImg" & oChart.GetAttribute("sheet") & "_" & oChart.GetAttribute("no"))
                            End If
                        End If
                    Next
                End If
                ' Collects the conditional formats touched by each changed cell, and by the edited
                ' cell when bit 8 is set; appFmtCondition then writes their effect into mhResult.
                Dim mhIndexFmt As Hashtable '针对范围的行列数组
                mhIndexFmt = New Hashtable
                Dim oFcRoot As XmlElement
                oFcRoot = moBaseBook.moFcsAllRoot
                If Not (oFcRoot Is Nothing OrElse oFcRoot.ChildNodes.Count = 0) Then
                    If moBaseBook.ArrVResult.Count > 0 Then
                        For Each oArr As Object In moBaseBook.ArrVResult
                            t = oArr("t") + 1
                            r = oArr("r")
                            c = oArr("c")
                            moBaseBook.moCalculator.getFmtConditionByParam(oFcRoot, t, r, c, mhIndexFmt)
                        Next
                    End If
                    If bAutoCFs Then
                        moBaseBook.moCalculator.getFmtConditionByParam(oFcRoot, miSh, miR, miC, mhIndexFmt)
                    End If
                    '求出差异的集合，根据第一次添加范围的值到result
                    If mhIndexFmt.Count > 0 Then
                        moBaseBook.moCalculator.appFmtCondition(mhIndexFmt, moBaseBook.mhResult)
                    End If
                End If


                ''------后面还有数据验证的
                Dim oDVRoot As XmlElement
                oDVRoot = moBaseBook.moDvsAllRoot
                Dim mhIndex As Hashtable
                mhIndex = New Hashtable
                '添加检查所有数据验证
                If oDVRoot Is Nothing OrElse oDVRoot.ChildNodes.Count = 0 Then

                    Exit Try
                End If

                ' Data validation is checked only for the edited cell, not for the other changed
                ' cells.
                If bAutoDVs Then
                    moBaseBook.moCalculator.getDataValidationByParam(oDVRoot, miSh, miR, miC, mhIndex)

                    '求出差异的集合，根据第一次添加范围的值到result
                    If mhIndex.Count > 0 Then
                        moBaseBook.moCalculator.appDataValidation(mhIndex, moBaseBook.mhResult)
                    End If
                End If
            Catch ex As Exception
                ' Any exception in the steps above is reported as error 239 with the exception
                ' message.
                mbHasError = True
                miErrNum = 239
                msErrMsg = ex.Message
            End Try
        End If

        ' The book is saved back to the session even after an error, as long as it was built.
        If moBaseBook IsNot Nothing Then SaveBookToSession(Me, moBaseBook)

        Dim sXmlDoc As String = "{isOk:false,errNum:-29,errMsg:'error'}"
        Dim mh As New Hashtable
        mh.Add("isOk", Not mbHasError)
        If mbHasError Then
            mh.Add("errNum", miErrNum)
            mh.Add("errMsg", msErrMsg)

        Else
            ' An expansion reply has no results; "postback" is added only on the second pass.
            If bExpand Then
                mh.Add("expand", True)
                If sUseBy = "second" Then
                    mh.Add("postback", True)
                End If
            Else
                ' A normal reply carries the changed values under "res", plus "ops" and "charts"
                ' only when they are present.
                mh.Add("res", moBaseBook.ArrVResult)
                If bHadOps Then
                    mh.Add("ops", mhOpId)
                End If
                If arvCharts.Count > 0 Then
                    mh.Add("charts", arvCharts)
                End If
            End If
        End If


        sXmlDoc = toJson(mh)
        ' The xh-id header carries the value getXHID derives from the request headers, as in the
        ' other handlers.
        Response.AppendHeader("xh-id", inc.mainfunc.getXHID(Request.Headers))
        Response.Write(sXmlDoc)
        Response.Flush()
        Response.End()
        Response.Close()
    End Sub
End Class
