' Builds print data for a workbook kept in the session and returns it as JSON: the template XML,
' generated rc XML, shape XML and print properties, each passed through Calculator.EncryptMessage
' with the same key. Page_Init1 loads the session's book table, and then Page_Load picks one entry
' by the "k" query value, builds a BaseBook and its rc XML, and calls MakeShapeXML. MakeShapeXML
' first adds template pictures through GetPicOnTmp, then adds one shape for each qualifying rc
' cell, and both paths write through EsShape2Xml into elements owned by the shared m_oXml
' document. A missing connection or any exception becomes isOk false with an error number and
' message.
Imports ESCal10
Public Class getPrintData
    Inherits ESBasePage
    ''' <summary>
    ''' Error state read when the JSON is built; mbHasError is also passed to makeRcXml, and if the
    ''' flag ends true without a caught exception, the defaults -1 and "error" are what gets
    ''' reported.
    ''' </summary>
    Private mbHasError As Boolean = False
    Private miErrNum As Int32 = -1
    Private msErrMsg As String = "error"
    Private mArrV As ArrayList
    Private thisBookData As BookData, thisBookKey As String
    Private mhBookDatas As Hashtable
    Protected Sub Page_Init1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        ' Runs in Init, before Page_Load reads the table; if the session has no "bookDatas", the
        ' lookup in Page_Load throws and is reported as -107.
        mhBookDatas = Session("bookDatas")
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '返回给页面
        Dim rtn As String
        Dim mySpecialXMLBuilder As Hashtable
        Dim base64_tp As String
        Dim base64_rc As String
        Dim base64_prop As String
        Dim oCal As ESCal10.Calculator
        Dim iActiveSheet As Int32
        Dim moBaseBook As BaseBook
        Dim sReqData As String, sOptions As String
        Dim sRcXml As String
        Dim base64_Shapes_Str As String
        ' Without a session connection nothing is built, and the reply carries errNum 64 with a
        ' resource message.
        If Session("conn") Is Nothing Then
            mbHasError = True
            miErrNum = 64
            msErrMsg = mRm.GetString("S00272")
        Else
            Try
                thisBookKey = Request.QueryString("k")
                thisBookData = mhBookDatas.Item(thisBookKey)

                moBaseBook = New BaseBook(thisConn, mhBookDatas.Item(thisBookKey), False)
                sReqData = Request.Form("data")
                mArrV = inc.mainfunc.joinClnArrvToSession(sReqData, Me.Page, thisBookKey, False)
                sOptions = Request.Form("options")
                ' Only the text before the first "|" is kept; a "|" at position 0 leaves the
                ' string unchanged.
                If sOptions.IndexOf("|") > 0 Then
                    sOptions = sOptions.Split("|"c)(0)
                End If
                iActiveSheet = -1

                ' The third comma field picks the sheet: when it is 1, the posted activesheet
                ' value plus one is used, so "2" gives 3; otherwise it stays -1. Fewer than three
                ' fields throws and is caught as -107.
                If sOptions.Split(","c)(2) = 1 Then
                    iActiveSheet = (Request.Form("activesheet") + 1)
                End If
                ' The rc XML is both a payload and the input MakeShapeXML scans for image cells,
                ' so it must be built first.
                sRcXml = moBaseBook.makeRcXml(moBaseBook.moTpRoot, False, False, False, mbHasError, -1, Nothing, True, iActiveSheet, mRm)

                oCal = New ESCal10.Calculator
                base64_tp = oCal.EncryptMessage(moBaseBook.moTpRoot.OuterXml, "-24Uie9+")
                base64_rc = oCal.EncryptMessage(sRcXml, "-24Uie9+")
                Dim shapeXML As Object
                shapeXML = MakeShapeXML(moBaseBook, sRcXml)
                base64_Shapes_Str = oCal.EncryptMessage(shapeXML, "-24Uie9+")
                ' Print properties are decrypted with PubWeb first and then re-encrypted with the
                ' Calculator key, so all four payloads reach the client in the same form.
                base64_prop = PubWeb.Decrypt(thisBookData.printProp, PubWeb.esSec_op.printXml)
                base64_prop = oCal.EncryptMessage(base64_prop, "-24Uie9+")
                oCal = Nothing
            Catch ex As Exception
                mbHasError = True
                miErrNum = -107
                msErrMsg = ex.Message
            End Try
        End If

        ' This placeholder is always replaced by the toJson result below.
        rtn = "{isOk:false,errNum:-29,errMsg:'error'}"
        mySpecialXMLBuilder = New Hashtable
        ' On error only errNum and errMsg follow isOk; on success the four encrypted payloads tp,
        ' rc, sp and prop are sent instead.
        mySpecialXMLBuilder.Add("isOk", Not mbHasError)
        If mbHasError Then
            mySpecialXMLBuilder.Add("errNum", miErrNum)
            mySpecialXMLBuilder.Add("errMsg", msErrMsg)
        Else
            mySpecialXMLBuilder.Add("tp", base64_tp)
            mySpecialXMLBuilder.Add("rc", base64_rc)
            mySpecialXMLBuilder.Add("sp", base64_Shapes_Str)
            mySpecialXMLBuilder.Add("prop", base64_prop)
        End If
        rtn = publicCls.toJson(mySpecialXMLBuilder, False)
        ' The xh-id header is derived from the request headers by getXHID and echoed on the reply.
        Response.AppendHeader("xh-id", inc.mainfunc.getXHID(Request.Headers))
        Response.Write(rtn)
        Response.Flush()
        Response.End()
        Response.Close()

    End Sub
    'css支持打印图片 start
    Private m_oXml As New System.Xml.XmlDocument
    ''' <summary>
    ''' One picture's position and source; each field becomes an attribute of the same name in
    ''' EsShape2Xml.
    ''' </summary>
    Private Structure EsShape
        Public Sheet As String
        Public TopLeftCellRow As Int32
        Public TopLeftCellCol As Int32
        Public BottomRightCellRow As Int32
        Public Top As Double
        Public Left As Double
        Public Width As Double
        Public Height As Double
        Public src As String
        Public baseUrl As String
    End Structure
    Private Function MakeShapeXML(ByVal moBaseBook As BaseBook, ByVal rcXML As String) As String
        Debug.Assert(Not moBaseBook Is Nothing)
        Debug.Assert(Not String.IsNullOrEmpty(rcXML))
        Dim c1, c2, i As Int32
        Dim r1, r2 As Int32
        Dim w, h As Double
        Dim pt_t, pt_l As Double
        Dim sh As Int32
        Dim shildren As Hashtable
        Dim cellTables As Hashtable
        Dim ctHandling As System.Xml.XmlElement
        Dim chHandling As System.Xml.XmlElement
        Dim item As System.Xml.XmlElement
        Dim selector As System.Xml.XmlElement
        Dim r As System.Xml.XmlElement
        Dim shape As EsShape
        Dim baseUrl = Me.GetBaseUrl()

        'd(r1-r2,c1-c2)
        Dim root As System.Xml.XmlElement
        'shapesRoot
        root = m_oXml.CreateElement("ShapeAttribute")
        '保存pics信息
        Dim picsRoot As System.Xml.XmlElement
        Dim charShapeRoot As Int32
        ' Template pictures are appended before cell images, so they come first in the shape XML.
        picsRoot = moBaseBook.moTpRoot.SelectSingleNode("WebContent/pics")
        If Not picsRoot Is Nothing AndAlso picsRoot.HasChildNodes Then
            charShapeRoot = 1
            GetPicOnTmp(root, picsRoot)
        Else
            charShapeRoot = 0
        End If

        m_oXml.LoadXml(rcXML)
        r = m_oXml.DocumentElement
        shildren = New Hashtable
        cellTables = New Hashtable

        ' Cells with bt 6 and a non-empty src are image cells; the XPath comparison also drops
        ' cells with no src attribute.
        Dim nodes = r.SelectNodes("t/r/f[@bt='6' and @src!='']")
        For Each item In nodes
            sh = item.GetAttribute("sh")
            r1 = item.GetAttribute("r1")
            r2 = item.GetAttribute("r2")
            c1 = item.GetAttribute("c1")
            c2 = item.GetAttribute("c2")

            ' Caches each sheet's standard node and att node, so the book XML is queried once per
            ' sheet.
            If Not shildren.ContainsKey(sh) Then
                selector = moBaseBook.moBkRoot.SelectSingleNode("sh/att/standard[../../@i=" & sh & "]")
                ctHandling = moBaseBook.moBkRoot.SelectSingleNode("sh/att[../@i=" & sh & "]")
                shildren.Add(sh, selector)
                cellTables.Add(sh, ctHandling)
            Else
                selector = shildren(sh)
                ctHandling = cellTables(sh)
            End If

            ' The sheet's default height and width are used for any row or column without an
            ' explicit size.
            h = CDbl(selector.Attributes("height").Value)
            w = CDbl(selector.Attributes("width").Value)
            pt_t = 0.0
            pt_l = 0.0
            ' Sums heights of rows r1 to r2 inclusive. For example, with r1=2, r2=3, row 2 sized
            ' 20 and row 3 unsized under a default of 15, pt_t is 35 and Height becomes 24.5.
            For i = r1 To r2
                ' The matching row element's r1..r2 range contains i, and the height is read from
                ' its parent rowheight element.
                chHandling = ctHandling.SelectSingleNode("rows/rowheight/row[" & CStr(i) & ">= @r1 and " & CStr(i) & " <= @r2]")
                If Not chHandling Is Nothing Then
                    pt_t = CDbl(pt_t) + CDbl(chHandling.ParentNode.Attributes("height").Value)
                Else
                    pt_t = CDbl(pt_t) + h
                End If
            Next
            For i = c1 To c2
                chHandling = ctHandling.SelectSingleNode("cols/colwidth/col[" & CStr(i) & ">= @c1 and " & CStr(i) & " <= @c2]")
                If Not chHandling Is Nothing Then
                    pt_l = CDbl(pt_l) + CDbl(chHandling.ParentNode.Attributes("width").Value)
                Else
                    pt_l = CDbl(pt_l) + w
                End If
            Next

            shape = New EsShape
            shape.Sheet = sh
            shape.TopLeftCellRow = r1
            shape.TopLeftCellCol = c1
            shape.BottomRightCellRow = r2
            ' A fixed 5.25 offset on top and left, with 10.5 (twice 5.25) taken from width and
            ' height, leaves an equal margin on every side of the cell range.
            shape.Top = CDbl(5.25)
            shape.Left = CDbl(5.25)
            shape.Width = pt_l - 10.5
            shape.Height = pt_t - 10.5
            shape.src = item.GetAttribute("src")
            shape.baseUrl = baseUrl
            EsShape2Xml(shape, root)
        Next

        Return root.OuterXml
    End Function

    Private Sub GetPicOnTmp(ByVal shapesRoot As System.Xml.XmlElement, ByVal picsRoot As System.Xml.XmlElement)
        Dim eachPic As System.Xml.XmlElement
        Dim picFullPath As String
        Dim shape As EsShape
        Dim baseUrl = Me.GetBaseUrl()
        For Each eachPic In picsRoot.ChildNodes
            ' The empty Then branch skips every picture whose utype is not "1".
            If eachPic.GetAttribute("utype") <> "1" Then
            Else
                ' Existence is checked on the disk path under the chart folder one level up, but
                ' src is written as a relative URL, so missing files produce no shape.
                picFullPath = Server.MapPath("..") & "\chart\" & eachPic.GetAttribute("path")
                If Not System.IO.File.Exists(picFullPath) Then
                    Continue For
                End If
                shape = New EsShape
                picFullPath = "../chart/" & eachPic.GetAttribute("path")
                '向页面输出shape
                shape.Sheet = eachPic.GetAttribute("sh")
                ' The relative offsets l_rela and t_rela take precedence over l and t when
                ' present.
                shape.Left = CDbl(eachPic.GetAttribute(CStr(IIf(eachPic.HasAttribute("l_rela"), "l_rela", "l"))))
                shape.Top = CDbl(eachPic.GetAttribute(CStr(IIf(eachPic.HasAttribute("t_rela"), "t_rela", "t"))))
                shape.Height = CDbl(eachPic.GetAttribute("h"))
                shape.Width = CDbl(eachPic.GetAttribute("w"))
                shape.TopLeftCellRow = eachPic.GetAttribute("r")
                shape.TopLeftCellCol = eachPic.GetAttribute("c")
                ' Without r2, the picture spans a single row, so the bottom row equals the top
                ' row.
                If eachPic.HasAttribute("r2") Then
                    shape.BottomRightCellRow = eachPic.GetAttribute("r2")
                Else
                    shape.BottomRightCellRow = eachPic.GetAttribute("r")
                End If
                shape.src = picFullPath
                shape.baseUrl = baseUrl
                EsShape2Xml(shape, shapesRoot)
            End If
        Next
    End Sub

    Private Sub EsShape2Xml(ByVal shape As EsShape, ByVal shapeRoot As System.Xml.XmlElement)
        Dim shapeNd As System.Xml.XmlElement

        shapeNd = m_oXml.CreateElement("shape")
        shapeRoot.AppendChild(shapeNd)
        shapeNd.SetAttribute("Sheet", shape.Sheet)
        shapeNd.SetAttribute("TopLeftCellRow", shape.TopLeftCellRow)
        shapeNd.SetAttribute("TopLeftCellCol", shape.TopLeftCellCol)
        shapeNd.SetAttribute("BottomRightCellRow", shape.BottomRightCellRow)
        shapeNd.SetAttribute("Top", shape.Top)
        shapeNd.SetAttribute("Left", shape.Left)
        shapeNd.SetAttribute("Width", shape.Width)
        shapeNd.SetAttribute("Height", shape.Height)
        ' Every shape gets Zorder 1 and HANDLE -1.
        shapeNd.SetAttribute("Zorder", 1)
        shapeNd.SetAttribute("HANDLE", -1)
        shapeNd.SetAttribute("src", shape.src)
        shapeNd.SetAttribute("baseUrl", shape.baseUrl)
    End Sub
    ''' <summary>
    ''' Returns scheme, host and port, with the application path appended unless it is the root "/";
    ''' without a current HttpContext it returns an empty string.
    ''' </summary>
    Private Function GetBaseUrl() As String
        Dim result As String = String.Empty
        Dim ctx = System.Web.HttpContext.Current
        Dim host As String
        Dim req As System.Web.HttpRequest
        If Not ctx Is Nothing Then
            req = ctx.Request
            host = req.Url.GetLeftPart(System.UriPartial.Authority)
            If req.ApplicationPath Is Nothing Or req.ApplicationPath = "/" Then
                result = host
            Else
                result = host + req.ApplicationPath
            End If
        End If
        Return result
    End Function
    'css支持打印图片 end
End Class
