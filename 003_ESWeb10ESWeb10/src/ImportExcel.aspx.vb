' Returns, as JSON, what a client needs to export a report record to Excel: the encrypted template
' and record XML, the record's name, fill date and user, a chart base URL and chart file names.
' Page_Load checks the session and builds a WebBook either from data cached in
' Session("bookDatas") or fresh from the template and record ids. It then reads the case record
' for the date and user. Each exit writes a JSON object with an isOk flag, adds the xh-id header
' and ends the response.
Imports System.Web.UI
Imports System.Xml

Public Class ImportExcel
    Inherits ESBasePage
    Private mhBookDatas As Hashtable

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Dim dicInfo As New Hashtable, rcSpec As String
        Dim iR As Integer, sMap As String, sRtName As String, sRept As String, sRcId As String
        Dim myCal As ESCal10.Calculator, iC As Integer, oBook As WebBook, oNodes As XmlNodeList
        Dim tpSpecOld As String
        Dim sServer As String, sUrl As String
        Dim sJson As String = "{isOk:false,errNum:-2,errMsg:'error'}"
        ' Without a connection, the error JSON is written and Response.End stops the page, so
        ' nothing below runs.
        If Session("conn") Is Nothing Then
            dicInfo.Add("isOk", False)
            dicInfo.Add("errNum", -2)
            dicInfo.Add("errMsg", mRm.GetString("S00272"))
            sJson = publicCls.toJson(dicInfo, False)
            Response.AppendHeader("xh-id", inc.mainfunc.getXHID(Request.Headers))
            Response.Write(sJson)
            Response.Flush()
            Response.End()
            Response.Close()
        End If
        sRcId = Request("sRcid").Trim()
        sRept = Request("sRtId").Trim()
        sRtName = Request("sFlag").Trim()
        sMap = Request("sKK").Trim()

        oBook = New WebBook(thisConn, thisConn.conn)
        Dim oBase As BaseBook = Nothing
        ' The session branch is taken only when sKK is non-empty and sFlag is TRWC, TRW, TW, TR, Q
        ' or empty. For example, sKK "b1" with sFlag "TW" reloads cached data, while sFlag "X" or
        ' an empty sKK builds a new book from sRtId and sRcid.
        If Not (sMap = "" OrElse Not (sRtName = "TRWC" Or sRtName = "TRW" Or sRtName = "TW" Or sRtName = "TR" Or sRtName = "Q" Or sRtName = "")) Then
            Dim oSession As Hashtable = Session("bookDatas")
            Dim oTpNode As XmlElement, bk As BookProp = New BookProp(False, sRept, "", "")
            bk.IsReadOnly = True
            Dim oExist As XmlElement = Nothing
            ' The template root built here is kept as moTpRootOld on the loaded book, so sSpec
            ' below comes from it rather than from moTpRoot.
            oBook.MakeTpRoot(oTpNode, bk)
            oBase = oBook.loadFromSession(oSession(sMap))
            If Not oBase Is Nothing Then oBase.moTpRootOld = oTpNode
        Else
            Dim bk As BookProp = New BookProp(False, sRept, sRcId, "")
            bk.IsReadOnly = True
            oBase = oBook.NewBook(bk, 0, "", "", Nothing)
        End If


        If oBook.errNumber <> 0 Then
            errDebug(Me, oBook.errNumber, oBook.errDesc, True)

            dicInfo.Add("isOk", False)
            dicInfo.Add("errDesc", oBook.errDesc)
            dicInfo.Add("errNum", oBook.errNumber)
            sJson = publicCls.toJson(dicInfo, False)
            Response.AppendHeader("xh-id", inc.mainfunc.getXHID(Request.Headers))
            Response.Write(sJson)
            Response.Flush()
            Response.End()
            Response.Close()
            oBook = Nothing
            Exit Sub
        End If

        Dim sSpec As String, sUser As String, myCase As ESCore11.ESRepCase, isOk As Boolean
        Dim sDate As String
        myCal = New ESCal10.Calculator
        tpSpecOld = myCal.EncryptMessage(oBase.moTpRoot.OuterXml, "TEMPLATE_KEY_PLACEHOLDER")
        rcSpec = myCal.EncryptMessage(oBase.makeRcXml(Nothing, True, False, False, False, -1, Nothing, False, -1, Nothing), "CASE_KEY_PLACEHOLDER")
        ' tpspecold always holds moTpRoot, while tpspec prefers moTpRootOld when the session
        ' branch has set it.
        If oBase.moTpRootOld Is Nothing Then
            sSpec = myCal.EncryptMessage(oBase.moTpRoot.OuterXml, "TEMPLATE_KEY_PLACEHOLDER")
        Else
            sSpec = myCal.EncryptMessage(oBase.moTpRootOld.OuterXml, "TEMPLATE_KEY_PLACEHOLDER")
        End If
        myCal = Nothing

        myCase = New ESCore11.ESRepCase
        myCase.connect(thisConn.m_state)
        Call myCase.GetOne(sRcId)

        sMap = IIf(oBase.BookProp.RtName = Nothing, "", oBase.BookProp.RtName)

        ' Removing dashes from the date's string form gives a digit-only stamp when the culture
        ' uses dash separators.
        sDate = Replace(DateValue(myCase.fillDate), "-", "")
        sUser = myCase.FillUser


        ' Flag Q reports today and the logged-in user instead of the case's fill date and fill
        ' user.
        If sRtName = "Q" Then
            sDate = Replace(DateValue(Today), "-", "")
            sUser = thisConn.m_login.userName
        End If
        ' The default port 80 is left out of the URL, and any other port is written after the host
        ' name.
        If Request.ServerVariables("SERVER_PORT") = "80" Then
            sServer = Request.Url.Scheme & "://" & Request.ServerVariables("SERVER_NAME") & Request.ServerVariables("URL")
        Else
            sServer = Request.Url.Scheme & "://" & Request.ServerVariables("SERVER_NAME") & ":" & Request.ServerVariables("SERVER_PORT") & Request.ServerVariables("URL")
        End If
        ' The whole URL is lowercased first so the replace can match, turning a path ending in
        ' /App/RequestUrl/ImportExcel.aspx into /app/chart/.
        sUrl = sServer.ToLower.Replace("requesturl/importexcel.aspx", "chart/")
        Dim sFileNames As String, iSheet As Integer, sFile As String, sM As String, sPath As String
        sFileNames = ""
        ' Cells whose format has bt=6 hold a chart file base name. r1 and c1 index the row and
        ' column in ArrV, and sh is a 1-based sheet number, hence iSheet - 1.
        oNodes = oBase.moTpRoot.SelectNodes("ts/t/f[@bt=6]")
        If oNodes.Count > 0 Then
            For i As Integer = 0 To oNodes.Count - 1
                iR = CInt(oNodes.Item(i).Attributes("r1").Value)
                iC = CInt(oNodes.Item(i).Attributes("c1").Value)
                iSheet = CInt(oNodes.Item(i).Attributes("sh").Value)
                sM = oBase.ArrV(iSheet - 1)(iR)(iC).item("v")
                If Not sM = "" Then
                    sPath = Server.MapPath("..//chart//")
                    ' Dir returns the first file in the chart folder with that base name and any
                    ' extension. The names found are joined with |, as in a.png|b.jpg.
                    sFile = Dir(sPath & sM & ".*")
                    If Not sFile = "" Then
                        sFileNames = sFileNames & IIf(sFileNames = "", sFile, "|" & sFile)
                    End If
                End If

            Next
        End If


        dicInfo.Add("fileNames", sFileNames)
        dicInfo.Add("serverUrl", sUrl)
        dicInfo.Add("isOk", True)
        dicInfo.Add("tpspec", sSpec)
        dicInfo.Add("rcspec", rcSpec)
        dicInfo.Add("tpspecold", tpSpecOld)
        dicInfo.Add("sName", sMap)
        dicInfo.Add("sDate", sDate)
        ' sFilter is added only when a fill user is known.
        If Not sUser = "" Then
            dicInfo.Add("sFilter", sUser)
        End If
        sJson = publicCls.toJson(dicInfo, False)
        Response.AppendHeader("xh-id", inc.mainfunc.getXHID(Request.Headers))
        Response.Write(sJson)
        Response.Flush()
        Response.End()
        Response.Close()
    End Sub

End Class
