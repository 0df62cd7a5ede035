' Returns a JSON reply holding HTML table rows for a slice of one sheet of a book kept in the
' session under "bookDatas". Page_Load reads the book key, sheet, first row, row count and header
' flag from the query string, and cuts that slice from the book's row list. MakeHtmlMain turns the
' slice into the main rows. MakeHtmlLeft, called only when header=1, builds a separate column of
' row numbers. Any exception goes through pushErr_ into errNumber and errDesc, and those fields
' decide whether the JSON carries errNum/errMsg or the main/left HTML.
Imports System.Text
Imports System.Data
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Public Class RequestUrl_getRows1
	Inherits ESBasePage
	Dim errNumber As Integer = 0
	Dim errDesc As String = "unknow error"
	Dim thisBookKey As String
	Dim mhBookDatas As Hashtable
	''' <summary>
	''' Runs on Init, before Page_Load uses mhBookDatas; if the session has no "bookDatas", the
	''' lookup in Page_Load throws and is reported as error -41.
	''' </summary>
	Protected Sub Page_Init1(sender As Object, e As EventArgs) Handles Me.Init
		mhBookDatas = Session("bookDatas")
	End Sub
	Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim htm As String = ""
		Dim htmLeft As String = ""
		Dim hasHeader As Boolean = False
		'--正式：
		Dim arrT As ArrayList '非动态行列隐藏的。

		Dim sheetNo As Integer
		Dim begin As Long, count As Long

		Dim errTmp As Boolean
		Try
			errTmp = Session.Item("conn") Is Nothing
			If errTmp Then
				' A missing connection is raised here so the catch blocks record it and the reply
				' becomes an error JSON instead of rows.
				Err.Raise(-35, , mRm.GetString("S00272"))
			End If
			thisBookKey = Request.QueryString("k")
			sheetNo = Request.QueryString("sheetNo")
			' begin is both a zero-based index into the sheet's row list and the absolute row
			' number written into x attributes; for example begin=100 with n=50 gives list rows
			' 100..149 with x=100..149.
			begin = Request.QueryString("begin")
			count = Request.QueryString("n")
			hasHeader = (Request.QueryString("header") = "1")
			'获取arr /arrStd
			Dim objBook As Object = mhBookDatas.Item(thisBookKey)
			' GetRange throws when begin+count runs past the list, which ends up as error -41.
			arrT = objBook.ArrV(sheetNo).GetRange(begin, count)

			MakeHtmlMain(htm, arrT, begin, sheetNo, objBook.rowsHidden(sheetNo), objBook.rowsNotstd(sheetNo), objBook.rowsStd(sheetNo), objBook.colsHidden(sheetNo))

			If hasHeader Then
				MakeHtmlLeft(htmLeft, arrT, begin, objBook.rowsHidden(sheetNo), objBook.rowsNotstd(sheetNo), objBook.rowsStd(sheetNo))
			End If
			objBook = Nothing
		Catch ex As COMException
			' COM failures keep their own error code, and the message is prefixed with the failing
			' type and method name.
			Me.pushErr_(ex.ErrorCode, ex.TargetSite.DeclaringType.FullName & "." & ex.TargetSite.Name & ": " & ex.Message)

		Catch ex As Exception
			pushErr_(-41, ex.Message)
		End Try

		Dim hJson As New Hashtable
		hJson.Add("isOk", errNumber = 0)

		' When there is an error, only errNum/errMsg are sent, and the HTML built so far is
		' dropped.
		If Not errNumber = 0 Then
			hJson.Add("errNum", errNumber)
			hJson.Add("errMsg", errDesc)
		Else
			hJson.Add("main", htm)
			If hasHeader = True Then
				hJson.Add("left", htmLeft)
			End If
		End If
		Dim StrJson As String = publicCls.toJson(hJson, False)
		Response.Write(StrJson)
		Response.Flush()
		Response.End()
		Response.Close()
	End Sub
	Private Sub pushErr_(ByVal num As Integer, ByVal desc As String)
		errNumber = num
		errDesc = desc
	End Sub
	''' <summary>
	''' Each arrT element is a row ArrayList: item 0 holds row-level attributes such as width, and
	''' items 1..n are cell Hashtables whose index becomes the y attribute.
	''' </summary>
	Private Sub MakeHtmlMain(ByRef sHtml As String, ByRef arrT As ArrayList, ByVal begin As Integer, sh As Integer, ByVal rowsHidden As Hashtable,
		ByVal rowsNotstd As Hashtable, stdHeight As Integer, colsHidden As Hashtable)
		Dim bHidden As Boolean
		Dim bIsNotStd As Boolean
		Dim j, i As Integer

		Dim p As Integer
		Dim q As Integer
		Dim dTmp As editStyle
		Dim hsa As Hashtable
		Dim iRowCnt As Integer = arrT.Count - 1
		' The column count is taken from the first row, so an empty slice (n=0) throws here.
		Dim iColCnt As Integer = arrT.Item(0).count - 1
		Dim sb As New Text.StringBuilder
		Dim sbMain As New Text.StringBuilder
		Dim cssName As String = ""
		For i = 0 To iRowCnt
			Dim arr As ArrayList = arrT.Item(i)
			hsa = arr.Item(0)
			' The hidden and non-standard row tables are keyed by absolute row number, so the
			' slice offset begin is added.
			bHidden = rowsHidden.ContainsKey(begin + i)
			bIsNotStd = rowsNotstd.ContainsKey(begin + i)


			' The row's class is "xlHidden" for a hidden row, otherwise a height class from the
			' row's own height or the standard height.
			If bHidden Then
				cssName = "xlHidden"
			Else
				If bIsNotStd Then
					cssName = PubWeb.GetCssClsHeightName(rowsNotstd.Item(begin + i), False)
				Else
					cssName = PubWeb.GetCssClsHeightName(stdHeight, False)
				End If
			End If

			sbMain.Append("<tr")
			sbMain.Append(" class='" & cssName & "' ")
			sbMain.Append(">")

			sbMain.Append("<th " & "name='th'")
			Dim tmp As String = ""
			sbMain.Append(" class='" & cssName & "' ")
			If hsa.ContainsKey("width") Then
				tmp = tmp & " width:" & hsa.Item("width") & ";"
			End If
			If tmp.Length > 0 Then
				sbMain.Append(" style='")
				sbMain.Append(tmp)
				sbMain.Append("'")
			End If
			sbMain.Append(" x=" & (begin + i).ToString & " y='0'")
			sbMain.Append("></th>")


			For j = 1 To iColCnt
				hsa = arr.Item(j)

				' A cell is treated as hidden if either its row or its column is hidden.
				Dim bColHidden As Boolean = If(bHidden OrElse colsHidden.ContainsKey(j), 1, 0)

				' Hidden cells become empty self-closing tds that keep only the auto attribute.
				If bColHidden Then
					'完备:跟Html()方法比,extendedTo/或 rowSpan/colSpan同时出现的可能得排除.
					sbMain.Append("<td x=" & (begin + i).ToString & " y=" & j.ToString)
					sbMain.Append(" class='xlHidden' ")
					If hsa.ContainsKey("auto") Then
						sbMain.Append(" auto='" & hsa.Item("auto") & "'")
					End If
					sbMain.Append(" />")
				Else

					sbMain.Append("<td x=" & (begin + i).ToString & " y=" & j.ToString)
					If hsa.ContainsKey("css") Then
						sbMain.Append(" class='" & hsa.Item("css") & "'")
					End If
					' A cell without "s" is rendered as editStyle.cantEdit.
					If hsa.ContainsKey("s") Then
						dTmp = hsa.Item("s")
					Else
						dTmp = editStyle.cantEdit
					End If

					If hsa.ContainsKey("auto") Then
						sbMain.Append(" auto='" & hsa.Item("auto") & "'")
					End If

					If dTmp = editStyle.DisplayNone Then
						sbMain.Append(" style='display:none;' />")
					ElseIf dTmp = editStyle.VisibitiHidden Then
						sbMain.Append(" style='visibility:hidden;' />")
					ElseIf dTmp = editStyle.hiddenV Then
						If hsa.ContainsKey("rowSpan") Then
							sbMain.Append(" rowSpan='" & hsa.Item("rowSpan") & "'")
						End If
						If hsa.ContainsKey("colSpan") Then
							sbMain.Append(" colSpan='" & hsa.Item("colSpan") & "'")
						End If
						If hsa.ContainsKey("s") Then
							sbMain.Append(" s='" & hsa.Item("s") & "'")
						End If
						sbMain.Append(" />")
					Else
						' The value attribute is written only for non-negative styles, and it is
						' HTML-attribute-encoded, unlike the moAtts values copied below.
						If hsa.ContainsKey("v") AndAlso dTmp >= 0 Then
							sbMain.Append(" v='" & HttpUtility.HtmlAttributeEncode(hsa.Item("v")) & "'")
						End If
						For q = 0 To cell.moAtts.Length - 1
							If hsa.ContainsKey(cell.moAtts(q)) Then
								sbMain.Append(" " & cell.moAtts(q) & "='" & hsa.Item(cell.moAtts(q)) & "'")
							End If
						Next
						sbMain.Append(">")

						' A missing "bt" falls back to 2, which, like any value other than 6, 7 or
						' 20, goes to MakeTxt.
						If hsa.ContainsKey("bt") Then
							p = hsa.Item("bt")
						Else
							p = 2
						End If

						If p = 6 Then
							sbMain.Append(ExcelView.MakeImg(hsa, sh, begin + i, j, arrT, mRm, rowsHidden, rowsNotstd, stdHeight))
						ElseIf p = 7 Then
							sbMain.Append(ExcelView.MakeHref(hsa, Me))
						ElseIf p = 20 Then
							sbMain.Append(ExcelView.MakeHrefForUrl(hsa, Me))
						Else
							' Not bIsNotStd tells MakeTxt whether the row uses the standard
							' height.
							sbMain.Append(ExcelView.MakeTxt(hsa, begin + i, j, thisBookKey, Not bIsNotStd, rowsHidden, rowsNotstd, stdHeight))
						End If
						sbMain.Append("</td>")
					End If
				End If
			Next
			sbMain.Append("</tr>")
		Next
		sHtml = sbMain.ToString
	End Sub
	''' <summary>
	''' Builds the left header column: one tr/th per row with the same height class as the main
	''' rows, showing the absolute row number.
	''' </summary>
	Private Sub MakeHtmlLeft(ByRef sHtml As String, ByRef arr As ArrayList, ByVal begin As Integer,
			ByVal rowsHidden As Hashtable, ByVal rowsNotstd As Hashtable, stdHeight As Integer)
		Dim bHidden As Boolean
		Dim bIsNotStd As Boolean
		Dim i As Integer
		Dim heightCss As String
		Dim tmp As String

		Dim iRowCnt As Integer = arr.Count - 1
		Dim iColCnt As Integer = arr.Item(0).count - 1
		Dim sb As New Text.StringBuilder
		Dim sbMain As New Text.StringBuilder
		Dim hsa As Hashtable
		For i = 0 To iRowCnt
			bHidden = rowsHidden.ContainsKey(begin + i)
			bIsNotStd = rowsNotstd.ContainsKey(begin + i)

			Dim arrRow As ArrayList = arr.Item(i)
			hsa = arrRow.Item(0)
			If bHidden Then
				heightCss = "xlHidden"
			Else
				If bIsNotStd Then
					heightCss = PubWeb.GetCssClsHeightName(rowsNotstd.Item(begin + i), False)
				Else
					heightCss = PubWeb.GetCssClsHeightName(stdHeight, False)
				End If
			End If

			sbMain.Append("<tr")
			sbMain.Append(" class='" & heightCss & "'")
			sbMain.Append(">")

			sbMain.Append("<th " & "name='th'")
			'输出宽度信息
			tmp = ""
			sbMain.Append(" class='" & heightCss & "'")
			' tmp is always empty here, so no style attribute is written.
			If tmp.Length > 0 Then
				sbMain.Append(" style='")
				sbMain.Append(tmp)
				sbMain.Append("'")
			End If
			sbMain.Append(" x=" & (begin + i).ToString & " y='0'")
			sbMain.Append(">")

			' Hidden rows get an empty th so the rows still line up with the main table.
			If Not bHidden Then
				sbMain.Append((begin + i).ToString)
				'output 行号：
			End If
			sbMain.Append("</th>")
			sbMain.Append("</tr>")
		Next
		sHtml = sbMain.ToString
	End Sub
End Class
