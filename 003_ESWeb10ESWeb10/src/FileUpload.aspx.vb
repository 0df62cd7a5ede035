Imports System.Configuration
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.Page
Imports ESCommon
Partial Class FileUpload
    Inherits ESBasePage

	Dim msUrl, msOpType As String

    ''' <summary>
    ''' Opened in Page_Load from the session's connection, and used by every insert and delete
    ''' below.
    ''' </summary>
    Dim DBPub As ESCommon.DBPub = New ESCommon.DBPubClass
    Dim m_oDba As IDBAccessor
    Dim sRandomFileName As String
    ''' <summary>
    ''' Holds the sheet, row and column parts of ExtraParas, split on "-".
    ''' </summary>
    Dim sArray() As String
    ''' <summary>
    ''' A 1-based sheet number, stored as text and written to the "sh" column.
    ''' </summary>
    Dim sSheetNo As String
    Dim lR, lC As Integer
    Dim sFldId As String
    ''' <summary>
    ''' The value of the first posted form field, read on every operation but used only by
    ''' deleteFile as the name of the file in the chart folder.
    ''' </summary>
    Dim fileName As String

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Data binding runs only on the first request, and only when mRm is set.
        If Not IsPostBack AndAlso Not mRm Is Nothing Then
            Page.DataBind()
        End If

        ' Without a session connection the client gets an error message and cancelUpload(), and no
        ' database work is attempted.
        If Session("conn") Is Nothing Then
            errWindow.innerScript(Me, "feedback(""" & mRm.GetString("S00272") & """);cancelUpload();", "JavaScript", "showMsgClientScript", True, 0)
            Exit Sub
        End If
        m_oDba = DBPub.CreateDBA_Local(thisConn.conn)

        If Not IsPostBack Then
            ' The key comes from the "k" query value on the first request only, and ViewState
            ' carries it through later postbacks so that every record is written and deleted under
            ' the same "kk" value.
            ViewState("thisBookKey") = Request.QueryString("k")
        End If

        msOpType = Request.Form("OpType")

        ' A request with no OpType field just renders the page.
        If msOpType Is Nothing Then
            Exit Sub
        End If

        fileName = Request.Form(0)

        ' For delete operations, a posted ExtraParas field overwrites the hidden control's value
        ' before it is parsed.
        If msOpType = "DeleteFile" Or msOpType = "DeleteImage" Or msOpType = "DeleteLink" Then
            If Not Request.Form("ExtraParas") Is Nothing Then
                ExtraParas.Value = Request.Form("ExtraParas")
            End If
        End If
        ' ExtraParas must look like "random|sheet-row-col". For example, "abc|0-3-5" gives
        ' sRandomFileName "abc", sSheetNo "1" (the numeric "0" + 1 turns a 0-based sheet into a
        ' 1-based one), lR 3 and lC 5. A value without "|" or with fewer than three "-" parts
        ' throws here.
        sRandomFileName = ExtraParas.Value.Split("|")(0)
        sArray = ExtraParas.Value.Split("|")(1).Split("-")
        sSheetNo = sArray(0) + 1
        lR = sArray(1)
        lC = sArray(2)
        sFldId = hidFldId.Value

        ' Each branch handles a different table: InsertFile and InsertImage save a posted file,
        ' InsertLink stores only a URL, and the three delete types remove the cell's record.
        If msOpType = "InsertFile" Or msOpType = "InsertImage" Then 'insert case_link or case_pic
            insertFile()
        ElseIf msOpType = "DeleteFile" Or msOpType = "DeleteImage" Or msOpType = "DeleteLink" Then
            deleteFile()
        ElseIf msOpType = "InsertLink" Then 'insert case_link
            msUrl = Request.Form("hidUrl")
            insertLink()
        End If
    End Sub

	Private Function insertLink() As Boolean
		Dim upload_notifier As String = "<script type='text/javascript' language=""javascript"">"
        Dim sFileName As String = ""
        Dim sDisplay As String = msUrl

        ' JavaScriptStringEncode keeps quotes in the name or URL from ending the JavaScript string
        ' literal.
        upload_notifier += "feedback("""", """ & HttpUtility.JavaScriptStringEncode(sRandomFileName) & """, """ & msOpType & """, """ & HttpUtility.JavaScriptStringEncode(sDisplay) & """);"
        upload_notifier += "</script>"

		Page.ClientScript.RegisterStartupScript(Me.GetType(), "upload_notifier", upload_notifier)

        ' Slots 1 to 12 are filled, each with a value, a column name, a data type and an "="
        ' operator.
        Dim d_colA(12) As ESCommon.CESType_dbCol

		DBPub.SetDbCol(d_colA(1), ViewState("thisBookKey"), "kk", ESCommon.CESEnum_DataType.dcstring, False, "=", False, False)
		DBPub.SetDbCol(d_colA(2), sRandomFileName, "no", ESCommon.CESEnum_DataType.dcstring, False, "=", False, False)
		DBPub.SetDbCol(d_colA(3), 1, "state", ESCommon.CESEnum_DataType.dcint, False, "=", False, False)
		DBPub.SetDbCol(d_colA(4), sRandomFileName, "name", ESCommon.CESEnum_DataType.dcstring, False, "=", False, False)
		DBPub.SetDbCol(d_colA(5), "@URL", "type", ESCommon.CESEnum_DataType.dcstring, False, "=", False, False)
		DBPub.SetDbCol(d_colA(6), sFileName, "path", ESCommon.CESEnum_DataType.dcstring, False, "=", False, False)
		DBPub.SetDbCol(d_colA(7), sFldId, "rtfId", ESCommon.CESEnum_DataType.dcstring, False, "=", False, False)
		DBPub.SetDbCol(d_colA(8), sSheetNo, "sh", ESCommon.CESEnum_DataType.dcint, False, "=", False, False)
		DBPub.SetDbCol(d_colA(9), lR, "r", ESCommon.CESEnum_DataType.dcint, False, "=", False, False)
		DBPub.SetDbCol(d_colA(10), lC, "c", ESCommon.CESEnum_DataType.dcint, False, "=", False, False)
		DBPub.SetDbCol(d_colA(11), sDisplay, "display", ESCommon.CESEnum_DataType.dcstring, False, "=", False, False)
		DBPub.SetDbCol(d_colA(12), sDisplay, "fileName", ESCommon.CESEnum_DataType.dcstring, False, "=", False, False)

        m_oDba.InsertTable("case_link", d_colA, "", "", 1)
	End Function

	''' <summary>
	''' Removes the record for the cell, then deletes the named file when its path stays inside the
	''' chart folder. It answers with a JSON body {"isOk":true} instead of a page, and ends the
	''' response.
	''' </summary>
	Private Function deleteFile() As Boolean
        Dim s_cmd As String = "{isOk:false,errNum:-29,errMsg:'error'}"
        removePicFromXMl(sSheetNo, lR, lC, sFldId)

        Dim sFileName As Object = Server.MapPath("..") & "\chart\" & fileName
        ' Any exception from the file deletion is caught, so the JSON answer is still written.
        Try
            If isInChartFolder(CStr(sFileName)) Then
                File.Delete(CStr(sFileName))
            End If
        Catch ex As Exception
        End Try
        Dim lst As New Hashtable
        lst.Add("isOk", True)
        s_cmd = publicCls.toJson(lst, False)
        ' The xh-id header is copied from the request headers through getXHID, so the client can
        ' match this response to its request.
        Response.AppendHeader("xh-id", inc.mainfunc.getXHID(Request.Headers))
        Response.Write(s_cmd)
        Response.Flush()
        Response.End()
        Response.Close()
    End Function

    ''' <summary>
    ''' Saves the posted file as "&lt;random&gt;_&lt;client name&gt;" under the chart folder,
    ''' registers a client feedback script, and returns False on any failure before touching the
    ''' database. On success it replaces the cell's existing record with a new one in case_pic
    ''' (images) or case_link (files).
    ''' </summary>
    Private Function insertFile() As Boolean
        Dim bErr As Boolean = False
        Dim sFileExt, sDisplay, sNewFileName As String
        Dim upload_notifier As String = "<script type='text/javascript' language=""javascript"">"
        Dim sFileName As String = String.Empty
        sFileExt = String.Empty
        sDisplay = String.Empty


        If File1.PostedFile IsNot Nothing AndAlso File1.PostedFile.ContentLength > 0 Then
            Try
                Dim arrFileAndPath() As String
                ' Some browsers send a full client path, so only the part after the last backslash
                ' is kept. For example, "C:\docs\a.png" gives sDisplay "a.png" and sFileExt "png".
                ' A name without a dot gives InStrRev 0, so the whole name becomes the extension.
                arrFileAndPath = Split(File1.PostedFile.FileName, "\")
                sDisplay = arrFileAndPath(arrFileAndPath.Length - 1)
                sFileExt = Mid(sDisplay, InStrRev(sDisplay, ".") + 1)

                sNewFileName = sRandomFileName & "_" & sDisplay
                sFileName = Server.MapPath("..") & "\chart\" & sNewFileName
                ' The file is saved only when its path resolves inside the chart folder and its
                ' extension is not a server-executed type.
                If isInChartFolder(sFileName) AndAlso Not isServerScriptFile(sDisplay) Then
                    File1.PostedFile.SaveAs(sFileName)
                End If
                ' The same checks run again, and File.Exists confirms the save before success is
                ' reported.
                If isInChartFolder(sFileName) AndAlso Not isServerScriptFile(sDisplay) AndAlso File.Exists(sFileName) Then
                    ' When the LinkURLEncode setting is missing or "1", the client gets the URL
                    ' path-encoded name. Any other value sends the raw name.
                    If ConfigurationManager.AppSettings("LinkURLEncode") Is Nothing OrElse _
                    ConfigurationManager.AppSettings("LinkURLEncode") = "1" Then
                        upload_notifier += "feedback("""", """ & HttpUtility.JavaScriptStringEncode(Server.UrlPathEncode(sNewFileName)) & """, """ & msOpType & ""","""
                        upload_notifier += HttpUtility.JavaScriptStringEncode(sDisplay) & """);"
                    Else
                        upload_notifier += "feedback("""", """ & HttpUtility.JavaScriptStringEncode(sNewFileName) & """, """ & msOpType & ""","""
                        upload_notifier += HttpUtility.JavaScriptStringEncode(sDisplay) & """);"
                    End If
                Else
                    upload_notifier += "feedback(""" & mRm.GetString("S00270") & """);"
                    bErr = True
                End If

            Catch Ex As Exception
                ' The exception message is appended to the client feedback text.
                upload_notifier += "feedback(""" & mRm.GetString("S00270") & ": " & Ex.Message & """);"
                bErr = True
            End Try
        Else
            upload_notifier += "feedback(""" & mRm.GetString("S00270") & """);"
            bErr = True
        End If

        upload_notifier += "</script>"

        Page.ClientScript.RegisterStartupScript(Me.GetType(), "upload_notifier", upload_notifier)

        If bErr Then
            Return False
        End If

        ' Deleting any existing record for the same key, sheet, row, column and field first leaves
        ' one record per cell after the insert.
        removePicFromXMl(sSheetNo, lR, lC, sFldId)

        If msOpType = "InsertImage" Then
            ' Image records have ten columns and no display or fileName columns. Both record types
            ' keep the full server path in "path" and the extension with a leading dot in "type".
            Dim d_colA(10) As ESCommon.CESType_dbCol

            DBPub.SetDbCol(d_colA(1), ViewState("thisBookKey"), "kk", ESCommon.CESEnum_DataType.dcstring, False, "=", False, False)
            DBPub.SetDbCol(d_colA(2), sRandomFileName, "no", ESCommon.CESEnum_DataType.dcstring, False, "=", False, False)
            DBPub.SetDbCol(d_colA(3), 1, "state", ESCommon.CESEnum_DataType.dcint, False, "=", False, False)
            DBPub.SetDbCol(d_colA(4), sRandomFileName, "name", ESCommon.CESEnum_DataType.dcstring, False, "=", False, False)
            DBPub.SetDbCol(d_colA(5), "." & sFileExt, "type", ESCommon.CESEnum_DataType.dcstring, False, "=", False, False)
            DBPub.SetDbCol(d_colA(6), sFileName, "path", ESCommon.CESEnum_DataType.dcstring, False, "=", False, False)
            DBPub.SetDbCol(d_colA(7), sFldId, "rtfId", ESCommon.CESEnum_DataType.dcstring, False, "=", False, False)
            DBPub.SetDbCol(d_colA(8), sSheetNo, "sh", ESCommon.CESEnum_DataType.dcint, False, "=", False, False)
            DBPub.SetDbCol(d_colA(9), lR, "r", ESCommon.CESEnum_DataType.dcint, False, "=", False, False)
            DBPub.SetDbCol(d_colA(10), lC, "c", ESCommon.CESEnum_DataType.dcint, False, "=", False, False)

            m_oDba.InsertTable("case_pic", d_colA, "", "", 1)
        ElseIf msOpType = "InsertFile" Then
            Dim d_colA(12) As ESCommon.CESType_dbCol

            DBPub.SetDbCol(d_colA(1), ViewState("thisBookKey"), "kk", ESCommon.CESEnum_DataType.dcstring, False, "=", False, False)
            DBPub.SetDbCol(d_colA(2), sRandomFileName, "no", ESCommon.CESEnum_DataType.dcstring, False, "=", False, False)
            DBPub.SetDbCol(d_colA(3), 1, "state", ESCommon.CESEnum_DataType.dcint, False, "=", False, False)
            DBPub.SetDbCol(d_colA(4), sRandomFileName, "name", ESCommon.CESEnum_DataType.dcstring, False, "=", False, False)
            DBPub.SetDbCol(d_colA(5), "." & sFileExt, "type", ESCommon.CESEnum_DataType.dcstring, False, "=", False, False)
            DBPub.SetDbCol(d_colA(6), sFileName, "path", ESCommon.CESEnum_DataType.dcstring, False, "=", False, False)
            DBPub.SetDbCol(d_colA(7), sFldId, "rtfId", ESCommon.CESEnum_DataType.dcstring, False, "=", False, False)
            DBPub.SetDbCol(d_colA(8), sSheetNo, "sh", ESCommon.CESEnum_DataType.dcint, False, "=", False, False)
            DBPub.SetDbCol(d_colA(9), lR, "r", ESCommon.CESEnum_DataType.dcint, False, "=", False, False)
            DBPub.SetDbCol(d_colA(10), lC, "c", ESCommon.CESEnum_DataType.dcint, False, "=", False, False)
            DBPub.SetDbCol(d_colA(11), sDisplay, "display", ESCommon.CESEnum_DataType.dcstring, False, "=", False, False)
            DBPub.SetDbCol(d_colA(12), sDisplay, "fileName", ESCommon.CESEnum_DataType.dcstring, False, "=", False, False)

            m_oDba.InsertTable("case_link", d_colA, "", "", 1)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Deletes from case_pic for image operations and from case_link for all others. It matches the
    ''' book key, sheet, row, column and rtfId.
    ''' </summary>
    Private Sub removePicFromXMl(ByVal sheetNo As String, ByVal r As Integer, ByVal c As Integer, ByVal fldId As String)
        Dim sTmpTable As String = IIf(msOpType = "InsertImage" OrElse msOpType = "DeleteImage", "case_pic", "case_link")
        Dim d_colA(5) As ESCommon.CESType_dbCol

        DBPub.SetDbCol(d_colA(1), ViewState("thisBookKey"), "kk", ESCommon.CESEnum_DataType.dcstring, False, "=", False, False)
        DBPub.SetDbCol(d_colA(2), sheetNo, "sh", ESCommon.CESEnum_DataType.dcint, False, "=", False, False)
        DBPub.SetDbCol(d_colA(3), r, "r", ESCommon.CESEnum_DataType.dcint, False, "=", False, False)
        DBPub.SetDbCol(d_colA(4), c, "c", ESCommon.CESEnum_DataType.dcint, False, "=", False, False)
        DBPub.SetDbCol(d_colA(5), fldId, "rtfId", ESCommon.CESEnum_DataType.dcstring, False, "=", False, False)

        m_oDba.DeleteTable(sTmpTable, d_colA, "", "", 1)

    End Sub

    ''' <summary>
    ''' GetFullPath resolves ".." segments before the prefix test, so "...\chart\..\web.config"
    ''' fails. The test is case-insensitive, and the length check rejects the chart folder itself.
    ''' </summary>
    Private Function isInChartFolder(ByVal sPath As String) As Boolean
        Dim sBase As String = Path.GetFullPath(Server.MapPath("..") & "\chart\")
        Dim sFull As String = Path.GetFullPath(sPath)
        Return sFull.Length > sBase.Length AndAlso sFull.StartsWith(sBase, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Function isServerScriptFile(ByVal sName As String) As Boolean
        ' Trailing dots and spaces are trimmed first, so "x.ASPX. " is read as extension "aspx"
        ' and rejected. A name without an extension gives "" and passes.
        Dim sExt As String = Path.GetExtension(sName.TrimEnd("."c, " "c)).TrimStart("."c).ToLowerInvariant()
        Dim arrExt() As String = {"asp", "aspx", "ascx", "ashx", "asmx", "asa", "asax", "axd", "cer", "cdx", "cshtml", "vbhtml", "svc", "soap", "rem", "master", "shtml", "shtm", "stm", "php", "jsp"}
        Return Array.IndexOf(arrExt, sExt) >= 0
    End Function

End Class
