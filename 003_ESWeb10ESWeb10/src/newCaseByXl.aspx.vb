Option Explicit On
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class newCaseByXl
Inherits ESBasePage

#Region " Web 窗体设计器生成的代码 "

    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Page_Load uses this session table of open books to decide whether the book named by k can be
    ''' checked in.
    ''' </summary>
    Protected Sub Page_Init1(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '如果使用网络上的账套，能避免长传文件，提高运行速度
        If Not Session("bookDatas") Is Nothing Then
            mhBookDatas = CType(Session("bookDatas"), Hashtable)
        End If
    End Sub

#End Region
    ''' <summary>
    ''' This is Nothing when the session holds no bookDatas, and Page_Load then treats k as unknown.
    ''' </summary>
    Private mhBookDatas As Hashtable
    Private m_oBook As WebBook
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim resHa As New Hashtable
        Dim res As String = "{isOk:false,errNum:-2,errMsg:'error'}"
        ' Without a session connection the client gets errNum -2 as JSON; Response.End stops the
        ' request, so nothing below runs.
        If Session("conn") Is Nothing Then
            resHa.Add("isOk", False)
            resHa.Add("errNum", -2)
            resHa.Add("errMsg", mRm.GetString("S00272"))
            res = publicCls.toJson(resHa, False)
            Response.AppendHeader("xh-id", inc.mainfunc.getXHID(Request.Headers))
            Response.Write(res)
            Response.Flush()
            Response.End()
            Response.Close()
        End If
        ' The book is checked in only when k is non-blank and present in the session table; the
        ' empty Then branch covers every other case.
        If Request.QueryString("k") Is Nothing OrElse Request.QueryString("k").Trim = "" OrElse mhBookDatas Is Nothing OrElse (Not mhBookDatas.ContainsKey(Request.QueryString("k").Trim)) Then
        Else
            Call publicCls.checkInAtLeave(Me, Request.QueryString("k").Trim, True, False)
        End If
        Dim tmpRepRef As String
        tmpRepRef = ("" & Request.Form("TmpID")).Trim()
        '创建账套
        If tmpRepRef = "" Then
            Exit Sub
        End If
        m_oBook = New WebBook(thisConn, thisConn.conn)
        Dim oBook As BaseBook
        ' A new book is created from the template TmpID; a non-zero errNumber on the WebBook means
        ' creation failed.
        oBook = m_oBook.NewBook(New BookProp(False, tmpRepRef, "", ""), 0, "", "", Nothing)
        If m_oBook.errNumber <> 0 Then
            resHa.Add("isOk", False)
            resHa.Add("errNum", m_oBook.errNumber)
            resHa.Add("errMsg", m_oBook.errDesc)
            res = publicCls.toJson(resHa, False)
            Response.AppendHeader("xh-id", inc.mainfunc.getXHID(Request.Headers))
            Response.Write(res)
            Response.Flush()
            Response.End()
            Response.Close()
            Exit Sub
        End If
        Dim sBookKey As String
        sBookKey = oBook.BookProp.kk

        Dim tpstr As String
        tpstr = oBook.moTpRoot.OuterXml

        Dim tsElm As System.Xml.XmlElement
        tsElm = oBook.moTpRoot.SelectSingleNode("ts")
        ' The book is stored in the session so later requests can find it by the key returned to
        ' the client as k.
        publicCls.SaveBookToSession(Me, oBook)
        Dim oCal As New ESCal10.Calculator

        ' The template's ts element and the record XML are encrypted with the same key and
        ' returned as BookXml and FsXml.
        Dim rc_str As String = oCal.EncryptMessage(tsElm.OuterXml, "ENCRYPTION_KEY_PLACEHOLDER")

        Dim ccId As String = oCal.EncryptMessage(oBook.makeRcXml(Nothing, True, False, False, False, -1, Nothing, False, -1, Nothing), "ENCRYPTION_KEY_PLACEHOLDER")

        oCal = Nothing

        ' With TmpID R1 and WiId W5 this gives
        ' presave.aspx?repref=R1&aepUrl=saveByXl.aspx&wiId=W5; tmpRepRef is inserted without
        ' encoding.
        Dim redirectUrl As String = "presave.aspx?repref=" & tmpRepRef & "&aepUrl=saveByXl.aspx&wiId=" & oBook.BookProp.WiId
        '处理页面信息 end

        resHa.Add("isOk", True)
        resHa.Add("k", sBookKey)
        resHa.Add("BookXml", rc_str)
        resHa.Add("FsXml", ccId)
        resHa.Add("url1", redirectUrl)
        res = publicCls.toJson(resHa, False)
        Response.AppendHeader("xh-id", inc.mainfunc.getXHID(Request.Headers))
        Response.Write(res)
        Response.Flush()
        Response.End()
        Response.Close()

    End Sub

End Class
