' Validates a workbook posted from the browser and answers with a JSON object. Page_Init takes the
' session's book table, and Page_Load picks the book by the k query key. It merges the posted data
' into that book, stores it with xl_2_localDb and, unless the form turns it off, runs the not-null
' check. When that check fails, makeErrMsg groups the error specs by sheet and category into an
' HTML-ready message. Every outcome, exceptions included, ends by writing the JSON with an xh-id
' header and ending the response.
Imports System.Web.UI

Public Class RequestUrl_verify
    Inherits ESBasePage
    Private moBaseBook As BaseBook
    Private msReturn As String = ""
    Dim thisBookData As BookData
    Dim thisBookKey As String
    Dim mhBookDatas As Hashtable

    Const ExceptionErrNo = -2
    Protected Sub Page_Init1(sender As Object, e As EventArgs) Handles Me.Init
        ' Loaded at Init so that Page_Load can index it by the k key when it builds the BaseBook.
        mhBookDatas = Session("bookDatas")
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim hData As New Hashtable
        Dim sRet As String = "{isOk:false,errNum:" & ExceptionErrNo.ToString() & ",errMsg:'error'}"
        ' Without a connection in session the error JSON is sent here and Response.End stops the
        ' page, so the validation below never runs.
        If Session("conn") Is Nothing Then
            hData.Add("isOk", False)
            hData.Add("errNum", ExceptionErrNo)
            hData.Add("errMsg", mRm.GetString("S00272"))
            sRet = publicCls.toJson(hData, False)
            Response.AppendHeader("xh-id", inc.mainfunc.getXHID(Request.Headers))
            Response.Write(sRet)
            Response.Flush()
            Response.End()
            Response.Close()
        End If

        '----判断参数
        thisBookKey = Request.QueryString("k")

        Dim bHasError As Boolean = False
        Dim i_err_sheetNo As Integer = -1
        Dim i_err_num As Integer = -1
        Dim s_err_msg As String = "error"
        Dim arrErrSpec As New ArrayList
        Dim sTmp As String

        Dim bVerify As Boolean = True, bHasNullVerify As Boolean = True
        Try
            '--------整理clnArr数据

            moBaseBook = New BaseBook(thisConn, mhBookDatas(thisBookKey), False)

            sTmp = Request.Form("data")
            moBaseBook.moArrV = inc.mainfunc.joinClnArrvToSession(sTmp, Me.Page, thisBookKey, False)

            '不检查空数据类型
            If Request.Form("verify") IsNot Nothing Then
                If Request.Form("verify") = "false" Then
                    bVerify = False : bHasNullVerify = False
                End If
            ElseIf Request.Form("verifynull") IsNot Nothing Then
                If Request.Form("verifynull") = "false" Then
                    bHasNullVerify = False
                End If
            End If
            '------------

            If moBaseBook.xl_2_localDb() = False Then
                Throw New Exception(moBaseBook.ErrDescription)
            End If

            If bHasNullVerify Then
                Dim isOkNull As Boolean
                If moBaseBook.ValidNotNull_(isOkNull, i_err_sheetNo, arrErrSpec) = False Then
                    Throw New Exception(moBaseBook.ErrDescription)
                End If
                ' A failed not-null check is not an exception: it leaves isOk false and adds the
                ' sheet number, the raw specs and the readable message.
                If isOkNull = False Then
                    bHasError = True
                End If
            End If
            hData.Add("isOk", Not bHasError)
            If bHasError Then
                hData.Add("errSheetNo", i_err_sheetNo)
                hData.Add("errSpec", arrErrSpec)

                ' errNum stays -1 for validation failures, which keeps them apart from the -2 used
                ' for exceptions.
                hData.Add("errNum", i_err_num)

                s_err_msg = makeErrMsg(arrErrSpec)
                hData.Add("errMsg", s_err_msg)

            End If
            sRet = publicCls.toJson(hData, False)
        Catch ex As Exception
            ' Exceptions, including those thrown above, produce the same isOk/errNum/errMsg shape
            ' with errNum -2 and the exception message.
            sRet = "{isOk:false,errNum:" & ExceptionErrNo.ToString() & ",errMsg:""" & publicCls.toJSON_execTranslate(ex.Message) & """}"
        Finally
            ' Runs on every path, so the response always carries the header and whichever JSON
            ' sRet holds.
            Response.AppendHeader("xh-id", inc.mainfunc.getXHID(Request.Headers))
            Response.Write(sRet)
            Response.Flush()
            Response.End()
            Response.Close()
        End Try

    End Sub
    Private Function makeErrMsg(ByVal arrErrSpec) As String
        If arrErrSpec Is Nothing Then Return "error"
        Dim sRet As String = ""
        ' A non-null value that is not an ArrayList yields an empty message rather than "error".
        If arrErrSpec.GetType().Name.ToLower() <> "arraylist" Then Return sRet
        Dim hErrSpec, hTmp As Hashtable
        Dim et As Integer
        Dim sSpecData, erData As String
        sSpecData = "" : erData = ""
        Dim enu As IEnumerator = arrErrSpec.GetEnumerator
        Dim resultObj As New Hashtable
        While enu.MoveNext
            hErrSpec = enu.Current

            et = hErrSpec("t")

            ' Specs carrying pp add their text once, checked by substring, and it is listed before
            ' any cell errors.
            If hErrSpec.ContainsKey("pp") Then
                erData = hErrSpec("pp")
                If sSpecData.IndexOf(erData) < 0 Then
                    sSpecData &= erData & vbCrLf
                End If
            Else

                ' Other specs are grouped by sheet index t, then by their err category, with each
                ' cell appended after a comma. Two cells X and Y in category * give ",X,Y", which
                ' is printed later as "X,Y" after Substring(1).
                If resultObj.ContainsKey(et.ToString()) Then
                    hTmp = resultObj(et.ToString())
                Else
                    hTmp = New Hashtable
                    hTmp.Add("*", "")
                    hTmp.Add("#", "")
                    hTmp.Add("d", "")
                    resultObj.Add(et.ToString(), hTmp)
                End If
                hTmp(hErrSpec("err")) &= "," & PubWeb.CellCombiner(hErrSpec("r"), hErrSpec("c"))
            End If
        End While
        If sSpecData <> "" Then
            sRet = vbCrLf & sSpecData & vbCrLf
        End If
        enu = resultObj.GetEnumerator()
        Dim entry As Object
        Dim ele As Xml.XmlElement
        Dim sheetEle As Xml.XmlElement
        ele = moBaseBook.moTpRoot.SelectSingleNode("WebContent/bk")

        While enu.MoveNext()
            entry = enu.Current
            ' t is zero-based while the template's sh elements are numbered from 1, so sheet 0
            ' looks up sh[@i=1]. Sheets come out in Hashtable order, not sheet order.
            sheetEle = ele.SelectSingleNode("sh[@i=" & (CInt(entry.key) + 1) & "]")
            sRet &= vbCrLf & Space(2) & publicCls.rmFunc1(mRm.GetString("S00414"), sheetEle.GetAttribute("n")) & vbCrLf

            hTmp = entry.value
            ' Only the *, # and d categories are printed, each followed by its own resource text.
            If hTmp("*") <> "" Then
                sRet &= Space(6) & hTmp("*").Substring(1) & Space(1) & mRm.GetString("S00415") & vbCrLf
            End If
            If hTmp("#") <> "" Then
                sRet &= Space(6) & hTmp("#").Substring(1) & Space(1) & mRm.GetString("S00416") & vbCrLf
            End If

            If hTmp("d") <> "" Then
                sRet &= Space(6) & hTmp("d").Substring(1) & Space(1) & mRm.GetString("S00417") & vbCrLf
            End If
        End While
        ' Encoding comes first so the inserted <br> and &nbsp; are not escaped, keeping line
        ' breaks and indentation.
        sRet = System.Web.HttpUtility.HtmlEncode(sRet).Replace(vbCrLf, "<br>").Replace(" ", "&nbsp;")
        Return sRet
    End Function
End Class
