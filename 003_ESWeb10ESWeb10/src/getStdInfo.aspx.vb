''' <summary>
''' For one field of a session book, runs the field's condition through the ESCore11 rule agent and
''' returns JSON with the resulting standard name, td style and mia value. Page_Load builds a
''' BaseBook from the session data, merges the posted "data" into its moArrV, finds the field by
''' fid, and connects and initializes the agent. It then resolves report variables through
''' Rules.Rule_GetRepVar for the posted cell before calling ApplySimple. The first recordset cell is
''' passed to SetFldStdInfoOnDynamic to fill the field's std properties. Agent errors become isOk
''' false with the agent's number, other exceptions become a hand-built JSON with errNum -2, and the
''' Finally block writes the reply on every path.
''' </summary>
Public Class getStdInfo
    Inherits ESBasePage

    Dim thisBookKey As String
    Dim fid As String
	Dim moBaseBook As BaseBook
	Dim mhBookDatas As Hashtable
    Const ExceptionErrNo = -2
	Private Sub Page_Init1(sender As Object, e As EventArgs) Handles Me.Init
		mhBookDatas = Session("bookDatas")
	End Sub

	Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

		Dim bError As Boolean = False ' 内部错误:需要抛出 Exception
		Dim errnum As Integer = -1, stdMia As Integer = -1, errDesc As String = "error"
		Dim hs As New Hashtable
		Dim sRet As String = "{isOk:false,errNum:" & ExceptionErrNo.ToString & ",errMsg:'error'}"
		' Without a connection, the reply is sent at once with errNum -2 and message S00272.
		If Session.Item("conn") Is Nothing Then
			hs.Add("isOk", False)
			hs.Add("errNum", -2)
			hs.Add("errMsg", mRm.GetString("S00272"))
			sRet = publicCls.toJson(hs, False)
			Response.AppendHeader("xh-id", inc.mainfunc.getXHID(Request.Headers))
			Response.Write(sRet)
			Response.Flush()
			Response.End()
			Response.Close()
		End If
		Try
			thisBookKey = Request.QueryString("k")
			fid = Request.Form("fid")
			Dim sTR As String = Request.Form("data")
			Dim sheetNo As Integer = Request.Form("t")
			Dim ThisrowNo As Integer = Request.Form("r")
			Dim ThiscolNo As Integer = Request.Form("c")
			moBaseBook = New BaseBook(thisConn, mhBookDatas(thisBookKey), False)
			moBaseBook.moArrV = inc.mainfunc.joinClnArrvToSession(sTR, Me.Page, thisBookKey, False)
			Dim fld As xlField
			fld = moBaseBook.Tables.GetFld(fid)
			Dim xlTab As xlTable = CType(fld.Parent, xlTable)
			' mbIsData is True when the table style differs from TabStyleData, and it is passed as
			' is to Rule_GetRepVar.
			Dim mbIsData As Boolean = (xlTab.Style <> ESCore11.CESEnum_TabStyle.TabStyleData)
			'用ESCore接口方便
			Dim mo As ESCore11.ESRuleAgent = New ESCore11.ESRuleAgentClass()
			Call mo.connect(thisConn.m_state, thisConn.conn)
			mo.initForApply(moBaseBook.BookProp.RtId, thisConn.m_state.userId, moBaseBook.BookProp.RcId, moBaseBook.BookProp.kk, moBaseBook.BookProp.wftName, Nothing, Nothing)
			Dim p As xlRng
			Dim sActRepVar As String
			Dim sCond As String = fld.opCondSpec
			Dim mctl As New Rules(moBaseBook)
			sActRepVar = mo.getRepVar(sCond)
			p = New xlRng
			' The range covers only the posted cell: row r, column c, on sheet t.
			p.SetRng(ThisrowNo, ThiscolNo, ThisrowNo, ThiscolNo, sheetNo)
			Call mctl.Rule_GetRepVar(sActRepVar, xlTab.TabId, mbIsData, p, True)
			Dim oRs As ESCommon.IRecordset
			oRs = mo.ApplySimple(sCond, Nothing, Nothing, 0, 1, "", "", "", 0)
			If mo.errNumber <> 0 Then
				bError = True
				errnum = mo.errNumber
				errDesc = mo.errDescription
            Else
                Dim oneRow As Integer
                ' An empty recordset leaves oneRow at 0, so no std lookup runs and the reply has
                ' empty std data; for example, fid "F12" gives sn ",F12", s 0, mia 0.
                If oRs.RowCount = 0 Then
                    oneRow = 0
                Else
                    oneRow = oRs.Fields(0, 0)
                End If
                Dim sMinValue As String = ""
                Dim lgColor As Integer = 0, tdStyle As Integer = 0
                If oneRow <> 0 Then
                    ESVbPub.SetFldStdInfoOnDynamic(fld, oneRow.ToString, ESCore11.CESEnum_StdType.STNoStd)
                    ' The std values are copied only when the lookup produced a non-empty stdName.
                    If fld.stdName <> "" Then
                        lgColor = fld.StdMia
                        sMinValue = fld.stdName
                        tdStyle = ExcelView.stdType2TdStyle(fld.StdType, editStyle.textbox)
                    End If
                End If
				' sn packs the std name and the fid into one comma-separated string.
				hs.Add("sn", sMinValue & "," & fid)
				hs.Add("s", tdStyle)
				hs.Add("mia", lgColor)
			End If
			hs.Add("isOk", Not bError)
			If bError Then
				hs.Add("errNum", errnum)
				hs.Add("errMsg", "获取动态数据规范出错：<br/>" & errDesc)
			End If
			sRet = publicCls.toJson(hs, False)
		Catch ex As Exception
			' The exception text goes through toJSON_execTranslate because it is inserted by hand
			' into a double-quoted JSON string.
			sRet = "{isOk:false,errNum:" & ExceptionErrNo.ToString & ",errMsg:""获取动态数据规范出错：<br/>" & publicCls.toJSON_execTranslate(ex.Message) & """}"
		Finally
			Response.AppendHeader("xh-id", inc.mainfunc.getXHID(Request.Headers))
			Response.Write(sRet)
			Response.Flush()
			Response.End()
			Response.Close()
		End Try
    End Sub
End Class
