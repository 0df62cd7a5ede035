Imports System.Xml
Imports ESWeb10.ESWeb10.publicCls
Imports ESWeb10.Resources
Imports System.Collections.Specialized
Imports System.Web.UI

Namespace inc
Public Module mainfunc


    Public Function getXHID(ByVal coll As NameValueCollection) As String
        ' Returns the first value under xh-id; the collection must contain that key.
        Return coll.GetValues("xh-id")(0).ToString
    End Function

    ''' <summary>
    ''' 从query-string中取出部分数据，加到Session中
    ''' </summary>
    ''' <param name="params">json array字符串</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function joinClnArrvToSession(ByVal params As String, ByRef page As Web.UI.Page, ByVal bookKey As String, Optional ByVal paramsIsEncoded As Boolean = False) As ArrayList
        ' Session bookDatas is a Hashtable from book key to BookData. A missing table or key
        ' raises the S00643 resource message.
        If page.Session("bookDatas") IsNot Nothing Then
            Dim datas As Hashtable = page.Session("bookDatas")
            If Not datas.ContainsKey(bookKey) Then Throw New Exception(res.S00643)

            Dim bkData As BookData = datas(bookKey)
            ' With nothing to merge, the stored ArrV is returned as is and the session is not
            ' rewritten.
            If params Is Nothing OrElse params.Length = 0 Then Return bkData.ArrV
            Dim returnValue As ArrayList = joinClnArrV(bkData.ArrV, params, paramsIsEncoded, page)

            ' The entry and table are assigned back to the session. The returned list is the same
            ' ArrV that joinClnArrV changed in place.
            datas(bookKey) = bkData : page.Session("bookDatas") = datas
            Return returnValue
        Else
            Throw New Exception(res.S00643)
        End If
    End Function

    ''' <summary>
    ''' 从query-string中取出部分数据，加到arrV中
    ''' </summary>
    ''' <param name="arrV"></param>
    ''' <param name="params">json array字符串</param>
    ''' <param name="paramsIsEncoded"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function joinClnArrV(ByRef arrV As ArrayList, ByVal params As String, Optional ByVal paramsIsEncoded As Boolean = False, Optional ByVal page As Web.UI.Page = Nothing, _
                                Optional ByRef arrFill As ArrayList = Nothing, Optional ByVal getTxt As Boolean = False, Optional ByVal oBaseBook As BaseBook = Nothing) As ArrayList
        If params Is Nothing OrElse params.Length = 0 Then Return arrV
        ' Decoding needs the page's Server object, so an encoded string passed without a page is
        ' parsed undecoded.
        If paramsIsEncoded AndAlso page IsNot Nothing Then params = page.Server.UrlDecode(params)

        ' JSONto yields one Hashtable per element with t, r, c and v, plus optional txt and src.
        ' The parsed list also reaches the caller through arrFill.
        arrFill = JSONto(params)
        Dim vFillStyle As String = ""
        If arrFill.Count = 0 Then Return arrV
        For Each item As Hashtable In arrFill
            Dim t As Integer = item("t")
            Dim r As Long = item("r")
            Dim c As Long = item("c")
            Dim v As String = item("v")
            ' arrV nests tables, rows and cells, so an item {t:0, r:2, c:1, v:"5"} sets v on
            ' arrV(0)(2)(1); that cell must already exist.
            Dim oel As Hashtable = arrV(t)(r)(c)
            oel("v") = v
            ' Supplied text wins. Otherwise, when getTxt is set, the book's formatter builds the
            ' text from the cell's fid, so oBaseBook must then be given.
            If item.ContainsKey("txt") Then
                oel("txt") = item("txt")
            ElseIf getTxt Then
                ' Cleared before each call so the previous cell's text cannot carry over.
                vFillStyle = ""
                oBaseBook.moFormat.getValByStyle(PubWeb.getProp(oel, "fid", ""), v, vFillStyle)
                oel("txt") = vFillStyle
            End If
            ' src is appended only when the value is non-empty.
            If item.ContainsKey("src") AndAlso v <> "" Then PubWeb.appendProp(oel, "src", item("src"))
        Next
        Return arrV
    End Function

    Public Function getOpsHash(ByVal rcRoot As XmlElement) As Hashtable
        Dim returnValue As New Hashtable
        ' GetElementsByTagName searches all descendants, so ops elements at any depth are
        ' collected.
        Dim opses As XmlNodeList = rcRoot.GetElementsByTagName("ops")
        If opses Is Nothing Then Return returnValue

        For Each ops As XmlElement In opses
            Dim s As String = ops.GetAttribute("sn")
            ' When several ops share an sn, only the first is kept, with its children's inner
            ' texts in document order.
            If Not returnValue.ContainsKey(s) Then
                Dim lst As New ArrayList
                For Each itm As XmlElement In ops.ChildNodes
                    lst.Add(itm.InnerText)
                Next
                returnValue.Add(s, lst)
            End If
        Next
        Return returnValue
    End Function

    ''' <summary>
    ''' 取得grpFilter，先从url query-string中取，没有的话从Session中取出grpFilter。
    ''' 如果是从首页进入，先清空Session中的grpFilter
    ''' </summary>
    ''' <param name="myPage"></param>
    ''' <remarks></remarks>
    Public Sub SaveGrpFilterToSession(ByVal myPage As Page, ByVal request As Web.HttpRequest)
        ' Arriving from a page whose path contains left_begin resets the group filter before any
        ' new one is applied.
        If request.UrlReferrer IsNot Nothing AndAlso request.UrlReferrer.LocalPath IsNot Nothing AndAlso request.UrlReferrer.LocalPath.IndexOf("left_begin") > 0 Then
            myPage.Session("grpFilter") = ""
        End If

        If Not request.QueryString("fldId") Is Nothing Then
            Dim fldId As String = request.QueryString("fldId")
            If fldId IsNot Nothing AndAlso fldId.Length > 0 Then
                Dim fldV As String = request.QueryString("fldV")
                ' A filter is stored only when both fldId and fldV are non-empty. Otherwise the
                ' session keeps its prior value, or the empty one set above.
                If fldV IsNot Nothing AndAlso fldV.Length > 0 Then myPage.Session("grpFilter") = publicCls.makeGrpFilter(fldId, fldV, False)
            End If
        End If
    End Sub

End Module
End Namespace
