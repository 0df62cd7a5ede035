Imports System.Web
Imports System.Web.UI
Imports ESWeb10.ESWeb10.PubWeb
Imports ESCommon
''' <summary>
''' ExcelView操作的公有过程
''' </summary>
''' <remarks></remarks>
Public Class ExcelView

	''' <summary>
	''' stdType（数据字典中的值）
	''' </summary>
	''' <param name="stdType"></param>
	''' <param name="tdStyle">dropdown=4,tree=5,list=6,dynamic=7</param>
	''' <returns></returns>
	Public Overloads Shared Function stdType2TdStyle(ByVal stdType As Integer, Optional ByRef tdStyle As editStyle = ESCommon.editStyle.textbox) As editStyle
		' The raw integer is stored first, so a stdType of 0 or below matches no case and comes
		' back as that same numeric value cast to editStyle.
		tdStyle = stdType
		' The mapping is 3 to dropdown, 4 to tree, 5 to list and 6 to dynamic. Any other positive
		' value, such as 1, 2 or 7, becomes textbox.
		Select Case stdType
			Case 3
				tdStyle = ESCommon.editStyle.dropdown
			Case 4
				tdStyle = ESCommon.editStyle.tree
			Case 5
				tdStyle = ESCommon.editStyle.list
			Case 6
				tdStyle = ESCommon.editStyle.dynamic
			Case Is > 0
				tdStyle = ESCommon.editStyle.textbox
		End Select
		Return tdStyle
	End Function

	''' <summary>
	''' 获取指定rowspan单元格的行高
	''' </summary>
	''' <param name="r1"></param>
	''' <param name="r2"></param>
	''' <param name="rowsHidden"></param>
	''' <param name="rowsNotstd"></param>
	''' <param name="stdHeight"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overloads Shared Function GetCellHeightHasRowspan(ByVal r1 As Integer, ByVal r2 As Integer, ByVal rowsHidden As Hashtable, ByVal rowsNotstd As Hashtable, ByVal stdHeight As Double)
		' Adds the heights of rows r1 through r2 inclusive using GetRowHeight. For example, with
		' rows 2 to 4, row 3 hidden, row 4 non-standard at 30 and stdHeight 15, the result is
		' 15+0+30=45. If r2 is less than r1 the result is 0.
		Dim iHeight As Double = 0
		For i As Integer = r1 To r2
			iHeight += GetRowHeight(i, rowsHidden, rowsNotstd, stdHeight)
		Next
		Return iHeight
	End Function

	''' <summary>
	''' 生成图片html
	''' </summary>
	''' <param name="oCell">单元格</param>
	''' <param name="sheetNo">sheet2接口顺序</param>
	''' <param name="r">行号</param>
	''' <param name="c">列号</param>
	''' <param name="arrT">所有单元格</param>
	''' <param name="mRm">资源管理器</param>
	''' <param name="rowsHidden">隐藏行列表</param>
	''' <param name="rowsNotstd">非标行列表</param>
	''' <param name="stdHeight">标准行高</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Overloads Public Shared Function MakeImg(ByRef oCell As Hashtable, ByVal sheetNo As Integer, ByVal r As Long, ByVal c As Long, ByVal arrT As ArrayList, ByVal mRm As System.Resources.ResourceManager, ByVal rowsHidden As Hashtable, ByVal rowsNotstd As Hashtable, ByVal stdHeight As Double) As String
		' Nothing is emitted when the cell has no value or no image source.
		If getProp(oCell, "v", "") = "" Then Return ""
		If Not oCell.ContainsKey("src") Then Return ""

		Dim picSrc As String = oCell("src")

		Dim sTemp As String = ""
		Dim s0 As String = ""
		Dim s1 As String = ""
		' Only cells whose "s" value is not negative get the hover handler that builds context
		' menu 1.
		If CInt(oCell("s")) > -1 Then
			sTemp = "<img class='contextmenu1' title='" & mRm.GetString("S00273") & "' onclick='javascript:if (window.clickImage) clickImage(event);' onmouseenter='javascript:if (window.createMenu) createMenu(event, 1);' src='../chart/" & HttpUtility.HtmlEncode(picSrc) & "'"
		Else
			sTemp = "<img class='contextmenu1' title='" & mRm.GetString("S00273") & "' onclick='javascript:if (window.clickImage) clickImage(event);' src='../chart/" & HttpUtility.HtmlEncode(picSrc) & "'"
		End If
		s0 = "style='cursor:pointer;border:0;"

		'计算宽度
		Dim sWidth As String = ""
		If Not oCell.ContainsKey("colSpan") Then
			' The first entry of arrT holds the per-column descriptors, indexed by column, so the
			' column width is read from there.
			If arrT(0)(c).containskey("width") Then
				sWidth = arrT(0)(c)("width")
			Else
				sWidth = "100%"
			End If
		Else
			' For a merged cell, the widths of every spanned column are summed. A column that has
			' no width contributes nothing.
			Dim c1 As Integer = c
			Dim c2 As Integer = c + oCell("colSpan") - 1
			Dim iWidth As Double = 0

			For i As Integer = c1 To c2
				If arrT(0)(i).containskey("width") Then
					sWidth = arrT(0)(i)("width")
					' The last two characters are treated as the unit suffix (for example "pt"),
					' and the rest is converted to a number before being added.
					iWidth += sWidth.Substring(0, sWidth.Length - 2)
				End If
			Next
			' For example, spanned widths "50pt" and "40pt" sum to 90, giving "80pt". If no
			' spanned column has a width, the image falls back to 100%.
			If iWidth > 0 Then '减去两个边框2*4+1*4*2=16，大概留点余地，再减去2，所以为10
				sWidth = (iWidth - 10).ToString & "pt"
			Else
				sWidth = "100%"
			End If
		End If
		If sWidth.Length > 0 Then s0 += "width:" & sWidth & ";"

		Dim height As String = ""
		Dim r2 As Integer = r
		' Without rowSpan the height covers the single row r.
		If oCell.ContainsKey("rowSpan") Then r2 = r + oCell("rowSpan") - 1
		Dim iHeight As Double = GetCellHeightHasRowspan(r, r2, rowsHidden, rowsNotstd, stdHeight)
		' For example, a summed height of 45 gives "37px". Heights of 8 or less, including hidden
		' rows that give 0, fall back to 100%.
		If iHeight > 8 Then    '减去2个边框2+2
			height = (iHeight - 8).ToString & "px"
		Else
			height = "100%"
		End If
		Debug.Assert(height.Length > 0)

		s0 += "height:" & height & ";"
		sTemp += s0 & "'></img>"
		Return sTemp
	End Function

	''' <summary>
	''' 获取单元格行高
	''' </summary>
	''' <param name="r"></param>
	''' <param name="rowsHidden"></param>
	''' <param name="rowsNotstd"></param>
	''' <param name="stdHeight"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overloads Shared Function GetRowHeight(ByVal r As Integer, ByVal rowsHidden As Hashtable, ByVal rowsNotstd As Hashtable, ByVal stdHeight As Double) As Double
		' A hidden row counts as height 0 even if it also appears in rowsNotstd. Otherwise the
		' non-standard height is used, and if the row is neither, the standard height is used.
		If rowsHidden.ContainsKey(r) Then
			Return 0
		ElseIf rowsNotstd.ContainsKey(r) Then
			Return rowsNotstd.Item(r)
		Else
			Return stdHeight
		End If
	End Function

	''' <summary>
	''' 根据json属性生成a标签
	''' </summary>
	''' <param name="oCell">单元格</param>
	''' <param name="page">需要用ProxyPage.Controls.Add</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Overloads Public Shared Function MakeHref(ByRef oCell As Hashtable, ByVal page As Page) As String
		' As in MakeImg, no anchor is produced without both a value and a source.
		If getProp(oCell, "v", "") = "" Then Return ""
		If Not oCell.ContainsKey("src") Then Return ""
		Dim href As String = "<a href='"
		Dim src As String = oCell("src")
		'超链接中文文件传不过去，采用编码方式
		If System.Configuration.ConfigurationManager.AppSettings("LinkURLEncode") Is Nothing OrElse System.Configuration.ConfigurationManager.AppSettings("LinkURLEncode") = "1" Then
			href &= "../chart/" & HttpUtility.HtmlEncode(page.Server.UrlPathEncode(src.Substring(Len("../chart/"))))
		Else
			href &= HttpUtility.HtmlEncode(src)
		End If

		href &= "'"
		' The cell value becomes the anchor id, and the displayed text comes from "txt".
		href &= " id='" & HttpUtility.HtmlEncode(oCell("v")) & "'"

		href &= " Target='_blank'"
		href &= " class=contextmenu0"
		href &= " onclick='javascript:if (window.clickImage) clickImage(event);'"
		' Only cells whose "s" value is not negative get the hover handler that builds context
		' menu 0.
		If CInt(oCell("s")) > -1 Then href &= " onmouseenter='javascript:if (window.createMenu) createMenu(event, 0);'"
		href &= " >"
		href &= HttpUtility.HtmlEncode(oCell("txt")) & "</a>"
		Return href
	End Function

	Overloads Public Shared Function MakeHrefForUrl(ByRef oCell As Hashtable, ByVal page As Page) As String
		' Here the cell value itself is the link target, not "src".
		If getProp(oCell, "v", "") = "" Then Return ""
		Dim href As String = "<a href='"
		Dim src As String = getProp(oCell, "v", "")

		If Not Text.RegularExpressions.Regex.IsMatch(src.ToLower, "^\s*(http:|https:|ftp:|mailto:)") Then
			src = IIf(src.IndexOf("@") > 0, "mailto:", "http://") & src
		End If
		href &= HttpUtility.HtmlEncode(src) & "'"

		href &= " Target='_blank'"
		href &= " class=contextmenu0"
		href &= " onclick='javascript:if (window.clickImage) clickImage(event);'"
		If CInt(oCell("s")) > -1 Then href &= " onmouseenter='javascript:if (window.createMenu) createMenu(event, 0);'"
		href &= " >"
		href &= HttpUtility.HtmlEncode(oCell("txt")) & "</a>"
		Return href
	End Function

	''' <summary>
	''' 获取单元格显示内容html
	''' </summary>
	''' <param name="oCell">单元格信息</param>
	''' <param name="r">行号</param>
	''' <param name="c">列号</param>
	''' <param name="kk">控件id</param>
	''' <param name="isNotStdRow">是否非标行</param>
	''' <param name="rowsHidden"></param>
	''' <param name="rowsNotstd"></param>
	''' <param name="stdHeight"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Overloads Public Shared Function MakeTxt(ByRef oCell As Hashtable, ByVal r As Integer, ByVal c As Integer, ByVal kk As String, ByVal isNotStdRow As Boolean, ByVal rowsHidden As Hashtable, ByVal rowsNotstd As Hashtable, ByVal stdHeight As Integer) As String
		Dim isStdRow As Boolean = Not isNotStdRow
		Dim sTxt As String = ""
		If oCell.ContainsKey("txt") Then sTxt = oCell("txt")
		' CRLF is replaced before a bare LF, so a Windows line break becomes a single <br>. Spaces
		' become &nbsp; so runs of spaces are kept in the HTML.
		sTxt = HttpUtility.HtmlEncode(sTxt).Replace(Chr(13) & Chr(10), "<br>").Replace(Chr(10), "<br>").Replace(" ", "&nbsp;")
		' A cell with a link is wrapped in an anchor that calls GotoLink with the link value, the
		' row, the column and the control id. No height div is added in that case.
		If oCell.ContainsKey("link") Then
			sTxt = "<a href='#' onclick=""javascript:GotoLink(" & oCell("link") & "," & r & "," & c & ",'" & kk & "');"">" & sTxt & "</a>"
		ElseIf isStdRow Then '非标行的WriteHTML已经在客户端实现
			Dim sTdStyle As String = ""
			Dim css As String = ""
			If oCell.ContainsKey("css") Then css = oCell("css") & "-div"
			If oCell.ContainsKey("rowSpan") Then '取rowspan的高度
				' A merged cell's div is capped at the combined height of the spanned rows. The
				' inline expression applies the same cap for old Internet Explorer, which lacks
				' max-height.
				Dim iHeight As Integer = GetCellHeightHasRowspan(r, r + oCell("rowSpan") - 1, rowsHidden, rowsNotstd, stdHeight)
				sTdStyle = " style=""max-height:" & iHeight & "px;_height: expression(this.scrollHeight > " & iHeight & " ? '" & iHeight & "px': 'auto');""" '不能用height
				If css.Length > 0 Then sTdStyle = sTdStyle & "class='" & css & "'"
			Else
				' A single-row div takes its height class from that row's entry in rowsNotstd. The
				' cell's own css class, with "-div" added, is appended inside the same class
				' attribute.
				sTdStyle = " class='" & GetCssClsHeightName(rowsNotstd(r), False) & "-div " '前面已经有一个Cell了
				If css.Length > 0 Then sTdStyle = sTdStyle & css
				sTdStyle = sTdStyle & "'"
			End If
			sTxt = "<div " & sTdStyle & ">" & sTxt & "</div>"
		End If
		Return sTxt
	End Function

	''' <summary>
	''' 从数据库获取图片到本地
	''' </summary>
	''' <param name="sPicNo">图片编号</param>
	''' <param name="thisConn">当前es的conn</param>
	''' <param name="path">返回图片路径</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function GetPicFileToLocal(ByVal sPicNo As String, ByVal thisConn As connInfo, Optional ByRef path As String = "") As String
		Debug.Assert(Not String.IsNullOrEmpty(sPicNo))
		Dim oESM As ESCore11.ESM = New ESCore11.ESM
		Dim sFileName As String = ""
		' The picture is copied to a local file through the ESM component on the current
		' connection. The ByRef path receives that local path.
		oESM.connect(thisConn.m_state, thisConn.conn, 1)
		path = oESM.picToLocal(sPicNo)
		' A non-zero error number from ESM is turned into an exception carrying the number and
		' description, so no file name is returned in that case.
		If oESM.errNumber <> 0 Then
			Throw New Exception("查看图片出错(" & oESM.errNumber & "): " & oESM.errDescription)
		End If
		' Keeps only the text after the last backslash. For example, "D:\pics\p1.png" becomes
		' "p1.png" and is returned as "../chart/p1.png".
		sFileName = Mid(path, InStrRev(path, "\") + 1)      '去掉路径得到文件名
		sFileName = "../chart/" & sFileName
		Return sFileName
	End Function

	''' <summary>
	''' 图片添加到选定区域后的处理（用于所有界面）
	''' </summary>
	''' <param name="kk"></param>
	''' <param name="thisConn"></param>
	''' <param name="page"></param>
	''' <param name="arrFill"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function GetPicAfterSelected(ByVal kk As String, ByVal thisConn As connInfo, ByVal page As Page, ByRef arrFill As ArrayList)
		' Each arrFill entry is expected to be a Hashtable describing one filled cell.
		Dim iter = arrFill.GetEnumerator
		Dim dba As IDBAccessor
		Dim dbp As New DBPub
		Dim ht As Hashtable
		Dim sVal As String, lKk As Long
		Dim lR As Long, lC As Long
		Dim sFileServerPath As String
		dba = dbp.CreateDBA_Local(thisConn.conn)

		Do While iter.MoveNext
			ht = iter.Current
			Dim sSrc As String
			Dim sFld As String
			Dim iSh As Integer
			Dim iCt As Integer = ht.Item("bt")
			sVal = ht.Item("v")
			' Only entries whose "bt" is 6 and whose value is non-empty are processed. All other
			' entries are skipped.
			If (iCt = 6) AndAlso (sVal <> "") Then
				iSh = ht.Item("t")
				lR = ht.Item("r")
				lC = ht.Item("c")
				sSrc = ht.Item("src")
				sFld = ht.Item("fld")

				' An empty source means the picture must first be fetched to the server. The
				' resulting "../chart/..." source is written back into the entry, so the caller's
				' arrFill sees it. Otherwise the server path is rebuilt from the chart folder and
				' the source's file name.
				If sSrc = "" Then  '用户客户端选择图片位置
					sSrc = GetPicFileToLocal(ht.Item("picNo"), thisConn, sFileServerPath)
					ht.Item("src") = sSrc
				Else
					sFileServerPath = page.Server.MapPath("../chart") & "\" & System.IO.Path.GetFileName(sSrc)
				End If
				' Entries that still have no source get no database row.
				If sSrc = "" Then
					Continue Do
				End If

				Debug.Assert(Not String.IsNullOrEmpty(kk))
				Debug.Assert(Not String.IsNullOrEmpty(sVal))
				Debug.Assert(Not String.IsNullOrEmpty(sFileServerPath))
				Debug.Assert(Not String.IsNullOrEmpty(sFld))
				Debug.Assert(Not (iSh < 0 OrElse lR < 1 OrElse lC < 1))
				' Slots 1 to 10 are filled and slot 0 stays unset. The columns are control id,
				' number and name (both set to the cell value), state 1, file extension including
				' its dot, server path, field id, sheet, row and column.
				Dim arrColltion(10) As CESType_dbCol
				dbp.SetDbCol(arrColltion(1), kk, "kk", , False, "=", False, False)
				dbp.SetDbCol(arrColltion(2), sVal, "no", , False, "=", False, False)
				dbp.SetDbCol(arrColltion(3), 1, "state", CESEnum_DataType.adoInt, False, "=", False, False)
				dbp.SetDbCol(arrColltion(4), sVal, "name", , False, "=", False, False)
				dbp.SetDbCol(arrColltion(5), System.IO.Path.GetExtension(sFileServerPath), "type", , False, "=", False, False)
				dbp.SetDbCol(arrColltion(6), sFileServerPath, "path", , False, "=", False, False)
				dbp.SetDbCol(arrColltion(7), sFld, "rtfId", , False, "=", False, False)
				dbp.SetDbCol(arrColltion(8), iSh, "sh", CESEnum_DataType.adoInt, False, "=", False, False)
				dbp.SetDbCol(arrColltion(9), lR, "r", CESEnum_DataType.adoInt, False, "=", False, False)
				dbp.SetDbCol(arrColltion(10), lC, "c", CESEnum_DataType.adoInt, False, "=", False, False)
				' One case_pic row is inserted for each qualifying entry. The function sets no
				' return value, so it returns Nothing.
				dba.InsertTable("case_pic", arrColltion, "", "", 1)
			End If

		Loop
	End Function
End Class
