Imports Microsoft.Web.UI.WebControls
Public Class Appfunc_preSave
    Inherits ESBasePage

    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents btnSave As System.Web.UI.HtmlControls.HtmlInputButton

    Protected WithEvents PanelGen As System.Web.UI.WebControls.Panel
    Protected WithEvents txtRtId As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtUserName As System.Web.UI.WebControls.TextBox
    Protected WithEvents PanelTime As System.Web.UI.WebControls.Panel
    Protected WithEvents txtTimeDesc As System.Web.UI.WebControls.TextBox
    Protected WithEvents PanelWf As System.Web.UI.WebControls.Panel
    Protected WithEvents GridUser As System.Web.UI.WebControls.DataGrid

    Protected WithEvents hidMbHasNextTask As System.Web.UI.HtmlControls.HtmlInputHidden

    Dim moRcXml As Xml.XmlDocument = New Xml.XmlDocument()

    Private thisBookData As BookData
    Private thisBook As BookProp
    Private mhBookDatas As Hashtable
    Protected Sub Page_Init1(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        mhBookDatas = Session("bookDatas")
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Session("conn") Is Nothing Then
            errWindow.errDebug(Page, 3859, mRm.GetString("S00272"), True)
        Else
            If Not IsPostBack Then
                ' The key is copied into ViewState so that postbacks, such as the Save button
                ' click, find the same session entry. Later requests read it from ViewState, not
                ' from the query string.
                ViewState("thisBookKey") = Request.QueryString("k")
            End If
            ' Hashtable lookup returns Nothing for an unknown key, so a missing or stale key makes
            ' the next line throw a NullReferenceException.
            Me.thisBookData = Me.mhBookDatas(Me.ViewState("thisBookKey"))
            Me.thisBook = Me.thisBookData.thisBook
            If Not IsPostBack Then

                If Not mRm Is Nothing Then
                    Page.DataBind()
                End If
                ' Page state for later use: repref selects the template in NewRcInfo and feeds the
                ' URL clean-up in case_saveLast, and wiId decides whether setInterface looks for
                ' next workflow tasks.
                ViewState("repref") = Request.QueryString("repref")
                ViewState("rcId") = Request.QueryString("rcId")

                If Not Request.QueryString("wiId") Is Nothing Then
                    ViewState("wiId") = Request.QueryString("wiId")
                Else
                    ViewState("wiId") = ""
                End If


                ViewState("para") = Request.ServerVariables("QUERY_STRING")
                ' The raw query string is kept so case_saveLast can rebuild return URLs from it.
                ' The submit pair is removed so a rebuilt URL does not carry the submit action
                ' again.
                ViewState("para") = ViewState("para").replace("&submit=" & Request.QueryString("submit"), "")

                Dim nolaunchSave As Boolean = False
                ' hide is 1 only when the query string has hide exactly equal to "1". Any other
                ' value, or no value, gives 0 and leaves the normal save decision in place.
                Dim hide As Integer = If(Not Request.QueryString("hide") Is Nothing AndAlso Request.QueryString("hide") = "1", 1, 0)
                If hide Then nolaunchSave = True


                If Not Request.QueryString("aepUrl") Is Nothing Then
                    ViewState("aepUrl") = Request.QueryString("aepUrl")
                Else
                    ViewState("aepUrl") = ""
                End If
                If Not Request.QueryString("flag") Is Nothing Then
                    ViewState("flag") = Request.QueryString("flag")
                Else
                    ViewState("flag") = ""
                End If
                ' moTmp must be connected before setInterface runs, because NewRcInfo calls
                ' moTmp.GetOne. PromptNext is read on the next line only after that load.
                moTmp.conn(thisConn.m_state, Nothing)
                setInterface()
                ViewState("popMsgOnSave") = moTmp.Prop.PromptNext

                ' Temporary save and return of a work item hide the next-task panel and set the
                ' hidden flag to 0. As a result, getNextWfts returns an empty list for these
                ' requests.
                If Request.QueryString("submit") = "btnSaveTempWi" Then
                    PanelWf.Visible = False
                    hidMbHasNextTask.Value = 0
                    case_saveTempWi()
                ElseIf Request.QueryString("submit") = "btnUntreadWi" Then
                    PanelWf.Visible = False
                    hidMbHasNextTask.Value = 0
                    case_UntreadWi()
                ElseIf (Not (Not moTmp.Prop.PopWinOnSave) = 0 OrElse nolaunchSave) AndAlso Not PanelWf.Visible Then
                    case_save()

                Else
                    Dim sMsg As String = ""

                    sMsg &= "window.parent.preSaveDialogIsShow();"
                    sMsg &= putOffDiv()
                    errWindow.innerScript(Page, sMsg, "javascript", "showMsgClientScript", True, 0)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fills the header fields and then decides whether the user must choose people for next
    ''' workflow tasks. With no work item id the panel is hidden. Otherwise the workflow engine
    ''' returns task XML, each Task element becomes a grid row, and hidMbHasNextTask is set to 1 so
    ''' getNextWfts reads the grid when saving.
    ''' </summary>
    Public Sub setInterface()
        NewRcInfo()

        Dim bHasNext As Boolean = ViewState("wiId") = "" Or ViewState("wiId") Is Nothing
        If bHasNext Then
            PanelWf.Visible = False
        Else
            Dim sXml As String = ""

            Me.m_oEm.connect(thisConn.m_state, thisConn.conn, 1)

            ' CheckNextWfts fills sXml through its last argument. A False result is turned into a
            ' raised error carrying the engine's number and description.
            If Not Me.m_oEm.CheckNextWfts(thisBook.kk, thisBook.RtId, thisBook.RcId, thisBook.piId, thisBook.wftId, sXml) Then
                Err.Raise(m_oEm.errNumber, , m_oEm.errDescription)

            End If
            If sXml.Trim() = "" Then
                PanelWf.Visible = False
            Else

                Dim oXmlDoc As Xml.XmlDocument = New Xml.XmlDocument()
                Try
                    oXmlDoc.LoadXml(sXml)
                Catch ex As Xml.XmlException
                    ' Malformed task XML is reported and the Save button is hidden, so the user
                    ' cannot save without a valid task list.
                    errWindow.errDebug(Page, ex.LinePosition, ex.Message, True)
                    btnSave.Visible = False
                    Exit Sub
                End Try

                Dim oNode As Xml.XmlElement = oXmlDoc.DocumentElement
                Dim oNodes As Xml.XmlNodeList = oNode.SelectNodes("Task")
                Dim oNodecount As Integer = oNodes.Count
                If oNodecount = 0 Then
                    PanelWf.Visible = False
                Else
                    Dim oChildNode As Xml.XmlElement
                    Dim oDTable As DataTable = New DataTable
                    ' The first column is named fld0 and is written by index 0 below. It holds the
                    ' task name shown in the grid.
                    Dim dctemp As DataColumn = New DataColumn("fld" & 0)
                    oDTable.Columns.Add(dctemp)
                    dctemp = New DataColumn("ExceptCom")
                    oDTable.Columns.Add(dctemp)
                    dctemp = New DataColumn("Roles")
                    oDTable.Columns.Add(dctemp)
                    dctemp = New DataColumn("Depts")
                    oDTable.Columns.Add(dctemp)
                    dctemp = New DataColumn("rtId")
                    oDTable.Columns.Add(dctemp)
                    dctemp = New DataColumn("tId")
                    oDTable.Columns.Add(dctemp)
                    dctemp = New DataColumn("AssignedUsers")
                    oDTable.Columns.Add(dctemp)

                    Dim oDRow As DataRow
                    For row As Integer = 0 To oNodecount - 1
                        oDRow = oDTable.NewRow()
                        oChildNode = oNodes.Item(row)

                        oDRow(0) = oChildNode.GetAttribute("Name")
                        oDRow("ExceptCom") = oChildNode.GetAttribute("ExceptCom")
                        oDRow("Roles") = oChildNode.GetAttribute("Roles")
                        oDRow("Depts") = oChildNode.GetAttribute("Depts")
                        ' The row is indexed with "RtId" while the column is named "rtId".
                        ' DataTable column lookup falls back to a case-insensitive match, so this
                        ' fills rtId.
                        oDRow("RtId") = thisBook.RtId
                        oDRow("tId") = oChildNode.GetAttribute("Id")
                        oDRow("AssignedUsers") = oChildNode.GetAttribute("AssignedUsers")
                        oDTable.Rows.Add(oDRow)

                    Next

                    ' The grid's columns come from its markup. Only the first two headers are
                    ' localized here, and binding fires GridUser_ItemDataBound for each row.
                    With GridUser
                        .Columns(0).HeaderText = mRm.GetString("S00048")
                        .Columns(1).HeaderText = mRm.GetString("S00149")
                        .HeaderStyle.BackColor = Drawing.Color.FromName(Application("thBgColor"))
                        .DataSource = oDTable
                        .DataBind()
                        .Attributes.Add("style", "border:1px;border-top:1px #666 solid;border-right:1px #666 solid;border-left:1px #666 solid;width:96%;")
                    End With
                    hidMbHasNextTask.Value = 1

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads the template named by the repref value in ViewState and shows its name, the current
    ''' user and today's date. If the load fails, the error is reported but rtName is still read.
    ''' </summary>
    Public Sub NewRcInfo()

        If Not moTmp.GetOne(ViewState("repref"), 1) Then
            errWindow.errDebug(Page, moTmp.errNumber - vbObjectError, moTmp.errDescription, True)
        End If
        Me.a_sRptName = moTmp.rtName
        txtRtId.Text = moTmp.rtName
        txtUserName.Text = thisConn.m_state.userName
        txtTimeDesc.Text = Today.ToShortDateString

    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.ServerClick
        case_save()
    End Sub
    ''' <summary>
    ''' Shared by the normal and temporary save paths. It first confirms the check-out of an
    ''' existing work item, then gathers the chosen next tasks and calls the engine's CaseSave. The
    ''' ByRef updId and savePrompt are passed on to CaseSave, and case_save reads them afterwards.
    ''' </summary>
    Private Function case_saveBook(Optional ByVal saveTempWi As Boolean = False, Optional ByRef updId As String = "", Optional ByRef savePrompt As String = "") As Boolean
        case_saveBook = False
        Me.m_oEm.connect(thisConn.m_state, thisConn.conn, 1)
        Dim bRet As Boolean = False

        ' The check-out state is tested only for existing books that have a work item id. New
        ' books skip it.
        If Not thisBook.IsNew AndAlso Not String.IsNullOrEmpty(thisBook.WiId) Then
            If Not Me.m_oEm.checkoutState(thisBook.RcId, thisBook.WiId, thisConn.m_state.sesId, bRet) Then
                Err.Raise(Me.m_oEm.errNumber, , Me.m_oEm.errDescription)

            ElseIf Not bRet Then
                Dim sMsg As String = String.Empty
                sMsg &= "alert('" & mRm.GetString("S24575") & "');"
                sMsg &= "parent.handleSaveResponse(" & Chr(34) & jsString(Server.UrlDecode(Me.ViewState("aepUrl")) & "?") & Chr(34) & ",""" & """);" & vbCrLf
                errWindow.innerScript(Page, sMsg, "javascript", "poplist", True, 0)

                Return False
            End If
        End If
        Dim otherWorkflowTasks As String = ""
        Dim sNextWfts As String = getNextWfts(False)
        If Not Me.m_oEm.CaseSave(thisBook.kk, thisBook.RtId, thisBook.RcId, thisBook.IsNew, thisBook.WiId, thisBook.wftId, thisBook.wftName, saveTempWi, 0, sNextWfts, Nothing, otherWorkflowTasks, False, savePrompt, updId, Nothing, False, "", thisBook.bWiIsReadOnly) Then
            ' Engine error numbers have vbObjectError subtracted so the page shows the engine's
            ' own number.
            errWindow.errDebug(Page, Me.m_oEm.errNumber - vbObjectError, Me.m_oEm.errDescription, True)
            case_saveBook = False
        Else
            case_saveBook = True
        End If
    End Function
    Private Function Invoke3PartyWS(ByVal isNew As Boolean, ByVal appConfig As String, ByVal oDotoList As Xml.XmlDocument) As Boolean

        Dim oElement As Xml.XmlElement
        Dim nodeLsit As Xml.XmlNodeList

        If isNew Then
            nodeLsit = oDotoList.SelectNodes("todo/wi")
        Else
            nodeLsit = oDotoList.SelectNodes("doing/wi")
        End If

        If nodeLsit Is Nothing Then
            Exit Function
        End If

        Dim oConfigXml As Object
        oConfigXml = PubWeb.GetAppConfigXml(Server.MapPath("~") & "\" & appConfig)

        If oConfigXml Is Nothing Then
            Exit Function
        End If
        Dim oConfigRoot As Xml.XmlElement = oConfigXml.DocumentElement
        ' The leading slash makes this an absolute path, so it matches only a root element named
        ' ws.
        Dim wsNode As Xml.XmlElement = oConfigRoot.SelectSingleNode("/ws")
        If wsNode Is Nothing Then
            Exit Function
        End If

        Dim T_weburl As String = wsNode.Attributes("url").Value
        Dim t_protol As String = wsNode.Attributes("protocol").Value
        Dim t_MethodName As String
        '获取看板里面需要传的字段的集合
        Dim methodNode As Xml.XmlElement
        Dim InParamNodes As Xml.XmlNodeList
        If isNew Then
            methodNode = wsNode.SelectSingleNode("methods/method[@std='insert']")
            If methodNode Is Nothing Then
                Exit Function
            End If
            t_MethodName = methodNode.GetAttribute("name")
            InParamNodes = methodNode.SelectNodes("inparams/param")

        Else
            methodNode = wsNode.SelectSingleNode("methods/method[@std='update']")
            If methodNode Is Nothing Then
                Exit Function
            End If
            t_MethodName = methodNode.GetAttribute("name")
            InParamNodes = methodNode.SelectNodes("inparams/param")
        End If

        Dim hatable As Hashtable
        For Each oElement In nodeLsit
            hatable = New Hashtable
            For Each w_methodNode As Xml.XmlElement In InParamNodes
                If w_methodNode.GetAttribute("field") = String.Empty Then
                    ' Hashtable.Add throws on a repeated key, so two params with the same name
                    ' attribute stop this loop.
                    hatable.Add(w_methodNode.GetAttribute("name"), w_methodNode.GetAttribute("def"))
                Else
                    hatable.Add(w_methodNode.GetAttribute("name"), oElement.GetAttribute(w_methodNode.GetAttribute("field")))
                End If

            Next
            ' A failing call for one work item is swallowed so the remaining items are still sent.
            Try
                publicCls.InvokeWebServices(T_weburl, t_MethodName, t_protol, hatable)
            Catch ex As Exception
            End Try

        Next

    End Function
    ''' <summary>
    ''' Full save. The second argument receives updId from case_saveBook and the third receives the
    ''' save prompt; both are handed to case_saveLast. On failure the waiting display is cleared,
    ''' and callers that came from saveByXl.aspx are also told about the error.
    ''' </summary>
    Private Sub case_save()

        Dim otherWorkflowTasks As String = ""
        Dim msg As String = ""
        If Not case_saveBook(False, otherWorkflowTasks, msg) Then
            errWindow.innerScript(Page, putOffDiv, "javascript", "showMsgClientScript", True, 0)
            If Me.ViewState("aepUrl") = "saveByXl.aspx" Then
                Dim sMsg As String
                sMsg = "parent.handleSaveResponse('', '保存出错');"
                errWindow.innerScript(Page, sMsg, "javascript", "errorOnSaveCase", True, 0)
            End If
        Else
            errWindow.innerScript(Page, putOffDiv, "javascript", "showMsgClientScript", True, 0)
            case_saveLast("", otherWorkflowTasks, msg)
        End If

    End Sub
    ''' <summary>
    ''' Saves the book as a temporary work item. On failure or an exception it clears the waiting
    ''' display and runs the client doCancel. On success it ends through case_saveLast with the
    ''' temporary-save message.
    ''' </summary>
    Private Sub case_saveTempWi()
        Try
            If Not case_saveBook(True) Then
                errWindow.innerScript(Page, putOffDiv, "javascript", "showMsgClientScript", True, 0)
                goBackAtClient()
                Exit Sub
            Else
                errWindow.innerScript(Page, putOffDiv, "javascript", "showMsgClientScript", True, 0)
            End If
        Catch ex As Exception
            errWindow.innerScript(Page, putOffDiv, "javascript", "showMsgClientScript", True, 0)
            errWindow.errDebug(Page, -852, ex.Message, True)
            goBackAtClient()
            Exit Sub
        End Try
        case_saveLast(mRm.GetString("S00316"))
    End Sub
    ''' <summary>
    ''' Sends the current work item back through BackWorkItem. Failures are handled like the
    ''' temporary save. Success ends in case_saveLast with its own message.
    ''' </summary>
    Private Sub case_UntreadWi()
        Dim bAtBeginning As String
        Dim wiId As String = ViewState("wiId")
        Try
            m_oEm.connect(thisConn.m_state, thisConn.conn, 1)
            Dim possNextTaskUsers As String = ""
            If Not Me.m_oEm.BackWorkItem(Me.thisBook.WiId, possNextTaskUsers, Me.thisBook.RcId, Me.thisBook.RtId, Me.thisBook.kk, Me.thisBook.bSaveRetData, bAtBeginning) Then
                errWindow.innerScript(Page, putOffDiv, "javascript", "showMsgClientScript", True, 0)
                errWindow.errDebug(Page, Me.m_oEm.errNumber, Me.m_oEm.errDescription, True)
                goBackAtClient()
                Exit Sub
            Else
                errWindow.innerScript(Page, putOffDiv, "javascript", "showMsgClientScript", True, 0)
            End If
        Catch ex As Exception
            errWindow.innerScript(Page, putOffDiv, "javascript", "showMsgClientScript", True, 0)
            errWindow.errDebug(Page, -852, ex.Message, True)
            goBackAtClient()
            Exit Sub
        End Try
        case_saveLast(mRm.GetString("S00317"))

    End Sub
    ''' <summary>
    ''' Final step of each successful path. It picks the message, strips work-item keys from the
    ''' saved query string, and decides whether the connection is checked in. It then emits one
    ''' parent-window script call chosen by login mode, updId, whether the book is new, and the
    ''' template's print and next-task settings. Last, it stores the book data back in session.
    ''' </summary>
    Private Sub case_saveLast(Optional ByVal msg As String = "", Optional ByVal updId As String = "", Optional ByVal savePrompt As String = "")
        Dim ifLogout As Boolean
        Dim sOuterLoginState As String
        Dim newPara As String = ""
        '处理返回信息
        If savePrompt = "" Then
            If msg = "" Then msg = mRm.GetString("S00146")
            msg = msg     '保存成功  
        Else
            msg = savePrompt
        End If
        Dim sResult As String
        sResult = ""
        newPara = Me.ViewState("para")
        ' "&ifBack=1" is removed before "ifBack=1" so a pair at the very start is also caught. For
        ' example, "ifBack=1&k=5" becomes "&k=5", and the leading & is dropped below, giving
        ' "k=5".
        newPara = newPara.Replace("&ifBack=1", "")
        newPara = newPara.Replace("ifBack=1", "")
        newPara = newPara.Replace("&wiId=" & Me.ViewState("wiId"), "")
        newPara = newPara.Replace("&wiNo=" & Me.ViewState("wiNo"), "")
        ' The repref pair is removed from the return URL only when the session holds no repref.
        If Session("repref") = "" Then
            newPara = newPara.Replace("&repref=" & Me.ViewState("repref"), "")
            newPara = newPara.Replace("repref=" & Me.ViewState("repref"), "")
        End If
        If Left(newPara, 1) = "&" Then newPara = Mid(newPara, 2)
        If Me.ViewState("popMsgOnSave") Is Nothing Then Me.ViewState("popMsgOnSave") = True
        Dim checkoutAtLeave As Boolean = True
        ' For a new book with the save message enabled, the key and template are remembered in
        ' session and check-in at leave is skipped.
        If (thisBook.IsNew AndAlso CBool(ViewState("popMsgOnSave"))) Then
            Session("lastKK") = thisBook.kk
            Session("lastRepref") = ViewState("repref")
            checkoutAtLeave = False
        End If
        ' The outer-login flag is read once and then cleared, so it affects only this save.
        sOuterLoginState = Session("OuterLoginState")
        Session("OuterLoginState") = Nothing

        ' HtmlEncode turns quotes into entities, which matters because msg is placed between
        ' double quotes in the script below without jsString. CRLF is replaced before lone LF and
        ' CR, so "a\r\nb" gives one break, not two.
        msg = System.Web.HttpUtility.HtmlEncode(msg).Replace(vbCrLf, "<br>").Replace(" ", "&nbsp;").Replace(vbLf, "<br>").Replace(vbCrLf, "<br>").Replace(vbCr, "<br>")

        ' Repeats until no doubled break remains. For example, three breaks in a row become two
        ' after one pass and one after the next.
        While (InStr(msg, "<br><br>") > 0)
            msg = msg.Replace("<br><br>", "<br>")
        End While
        ifLogout = thisBook.bLogoutAfterCommit
        If sOuterLoginState = "1" Or ifLogout Then   '外部登录的
            Dim oDoc As New Xml.XmlDocument
            oDoc.LoadXml(PubWeb.Decrypt(thisBookData.TpXml, PubWeb.esSec_op.Tpxml))

            Dim oItem As Xml.XmlElement = oDoc.DocumentElement
            ' GetAttribute returns an empty string when popNext is absent, and converting that to
            ' Integer throws.
            Dim iPopNext As Integer = oItem.GetAttribute("popNext")

            ' A new book not saved through saveByXl.aspx either ends the external session (popNext
            ' 0) or sends the parent to the index page. In the second case the workflow frame URL
            ' gets op=newCase and the template added.
            If thisBookData.thisBook.IsNew And Me.ViewState("aepUrl") <> "saveByXl.aspx" Then
                If iPopNext = 0 Then
                    btnSave.Visible = False
                    sResult &= "parent.handleSaveOut();" & vbCrLf
                ElseIf iPopNext <> 0 Then
                    msg &= "<br>" & mRm.GetString("S00148") '"现在您可以开始处理工作流中的工作项了"
                    newPara &= "&op=newCase"
                    newPara &= "&repref=" & ViewState("repref")
                    sResult &= "parent.handleSaveResponse(""../index.aspx"",""" & msg & """,""""" _
                        & ",""../Main/Framemain.aspx?" & jsString(newPara) & """);" & vbCrLf
                End If
            Else
                sResult &= "parent.handleSaveOut();" & vbCrLf

            End If
        Else
            Dim conidtion As Boolean = False  '自动刷新节点
            conidtion = (publicCls.GetSettings("AutoRefreshWiTreeNode", "") = "1")

            ' A non-empty updId is passed to the parent as a third argument with the return URL
            ' and message.
            If updId <> "" Then
                sResult &= "parent.handleSaveResponse(""" & jsString(Server.UrlDecode(Me.ViewState("aepUrl")) & "?" & newPara) _
                                        & """,""" & msg & """,""" & jsString(updId) & """);" & vbCrLf

            Else
                If thisBookData.thisBook.IsNew And Me.ViewState("aepUrl") <> "saveByXl.aspx" Then
                    Dim oDoc As New Xml.XmlDocument
                    oDoc.LoadXml(PubWeb.Decrypt(thisBookData.TpXml, PubWeb.esSec_op.Tpxml))

                    Dim oItem As Xml.XmlElement = oDoc.DocumentElement
                    Dim iPopPrint As Integer = oItem.GetAttribute("popprint")
                    Dim iPopNext As Integer = oItem.GetAttribute("popNext")
                    Dim canPrint As Boolean = Session("canPrintCase")

                    ' Printing is offered only when the book allows it and the template's popprint
                    ' is non-zero. The save-message setting is passed to OpenPrint as "1" or "0".
                    If thisBook.canPrintCase And iPopPrint <> 0 Then
                        Dim popmsgAfterSave As String
                        If ViewState("popMsgOnSave") Then
                            popmsgAfterSave = 1
                        Else
                            popmsgAfterSave = 0
                        End If
                        checkoutAtLeave = False '在处理保存页面中，已经执行过了连接的检入操作(若是新建工作)，如果在处理print.aspx中再次检入，则由于修改或读取检入状态时的一些错误，导致扩展查询调用错误。
                        msg &= "<br>" & mRm.GetString("S00148") '"现在您可以开始处理工作流中的工作项了"
                        sResult &= "parent.OpenPrint(""" & jsString(Server.UrlDecode(Me.ViewState("aepUrl")) & "?" & newPara) _
                                       & """,""" & msg & """,""" & """,""" & "main.aspx?" & jsString(newPara) _
                                        & """,""" & iPopPrint & """,""" & popmsgAfterSave & """);" & vbCrLf

                    ElseIf iPopNext <> 0 Then
                        msg &= "<br>" & mRm.GetString("S00148") '"现在您可以开始处理工作流中的工作项了"
                        sResult &= "parent.handleSaveResponse(""" & jsString(Server.UrlDecode(Me.ViewState("aepUrl")) & "?" & newPara) _
                                      & """,""" & msg & """,""" & """,""" & "main.aspx?" & jsString(newPara) & """);" & vbCrLf
                    Else
                        sResult &= "parent.handleSaveResponse(""" & jsString(Server.UrlDecode(Me.ViewState("aepUrl")) & "?" & newPara) _
                                          & """,""" & msg & """);" & vbCrLf
                    End If
                Else
                    sResult &= "parent.handleSaveResponse(""" & jsString(Server.UrlDecode(Me.ViewState("aepUrl")) & "?" & newPara) _
                                        & """,""" & msg & """);" & vbCrLf
                End If

            End If
        End If

        ' The response script is registered before the session write and check-in. Those two steps
        ' still run after the script is built.
        errWindow.innerScript(Page, sResult, "javascript", "poplist", True, 0)

        ' The possibly changed book data is written back to the shared session table so later
        ' pages see it.
        Me.mhBookDatas(Me.ViewState("thisBookKey")) = thisBookData
        Session("bookDatas") = Me.mhBookDatas

        '检入
        Call publicCls.checkInAtLeave(Page, Me.ViewState("thisBookKey"), checkoutAtLeave, False)
    End Sub
    ''' <summary>
    ''' Builds client script that hides the parent's notifier and waiting indicator. It does nothing
    ''' when the parent page is saveByXl.aspx.
    ''' </summary>
    Private Function putOffDiv() As String

        ''去掉waiting提示 
        putOffDiv &= "if(parent==null || parent==undefined) reutrn;" + _
        "if(parent.location.href.indexOf('saveByXl.aspx')==-1){" + _
        "parent.getNotifier().hide();parent.ES.hidWaiting(false);" + _
        "}"
    End Function
    ''' <summary>
    ''' Runs the client doCancel function to back out of the save dialog after a failure.
    ''' </summary>
    Private Sub goBackAtClient()
        errWindow.innerScript(Page, "doCancel();", "JavaScript", "doCancel", False, 1)
    End Sub
    Private Shared Function jsString(ByVal value As Object) As String
        Dim s As String = If(value Is Nothing, "", value.ToString())
        Dim sb As New System.Text.StringBuilder(s.Length)
        For Each c As Char In s
            Dim code As Integer = AscW(c)
            If code < 32 OrElse code = &H2028 OrElse code = &H2029 OrElse c = "\"c OrElse c = """"c OrElse c = "'"c OrElse c = "<"c OrElse c = ">"c OrElse c = "&"c Then
                sb.Append("\u").Append(code.ToString("x4"))
            Else
                sb.Append(c)
            End If
        Next
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' Returns an empty string unless setInterface found next tasks. Otherwise, for each grid row
    ''' it joins the hidden task id and the chosen users with "-", for example "12-u1". Each item is
    ''' added to a list through PubWeb.f_appItemToList with "|" as the separator.
    ''' </summary>
    Private Function getNextWfts(Optional ByVal saveTemp As Boolean = False) As String

        If hidMbHasNextTask.Value <> "1" Then
            Return ""
        End If

        Dim sWftList As String = ""
        Dim NextCount As Integer = GridUser.Items.Count
        For r As Integer = 0 To NextCount - 1
            PubWeb.f_appItemToList(CType(GridUser.Items(r).FindControl("txtTId"), System.Web.UI.HtmlControls.HtmlInputHidden).Value _
                        & "-" & CType(GridUser.Items(r).FindControl("txtUser"), System.Web.UI.HtmlControls.HtmlInputHidden).Value, sWftList, "|")

        Next
        Return sWftList

    End Function
    ''' <summary>
    ''' Rows without a txtUser control, such as the header, are skipped. Each data row gets a select
    ''' button that calls the client popUp with that row's hidden field ids and its ExceptCom,
    ''' Roles, Depts, rtId and AssignedUsers values. It also stores the row's task id for
    ''' getNextWfts.
    ''' </summary>
    Private Sub GridUser_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles GridUser.ItemDataBound
        Dim sScript As String
        If e.Item.FindControl("txtUser") Is Nothing Then
            Exit Sub
        End If
        Dim txtuser As System.Web.UI.HtmlControls.HtmlInputHidden = e.Item.FindControl("txtUser")
        Dim txtusername As System.Web.UI.WebControls.TextBox = e.Item.FindControl("txtUserName")
        sScript = "javascript:var a=popUp(" & Chr(34) & txtuser.ClientID & Chr(34) & ", " & Chr(34) & txtusername.ClientID & Chr(34) & "," & Chr(34) _
         & e.Item.DataItem("ExceptCom") & Chr(34) & "," & Chr(34) & e.Item.DataItem("Roles") & Chr(34) & "," & Chr(34) & e.Item.DataItem("Depts") & Chr(34) & "," & Chr(34) & e.Item.DataItem("rtId") & Chr(34) & "," & Chr(34) & e.Item.DataItem("AssignedUsers") & Chr(34) & ");"
        CType(e.Item.FindControl("btnSelect"), System.Web.UI.HtmlControls.HtmlInputButton).Attributes.Add("onclick", sScript)

        Dim hidtid As System.Web.UI.HtmlControls.HtmlInputHidden = e.Item.FindControl("txtTId")
        If Not hidtid Is Nothing Then
            hidtid.Value = e.Item.DataItem("tId")
        End If
    End Sub
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        moTmp = Nothing
    End Sub
#Region " Web Form Designer Generated Code "

#Region "  Globle Declarations "

    ''' <summary>
    ''' Workflow engine object. Every method that uses it calls connect first with the current
    ''' connection state.
    ''' </summary>
    Private m_oEm As ESCore11.ESM = New ESCore11.ESM
    ''' <summary>
    ''' Template object. It is connected in Page_Load, loaded by NewRcInfo, and released in
    ''' Page_Unload.
    ''' </summary>
    Private moTmp As ESCore11.ESTmp = New ESCore11.ESTmp
    Public a_sRptName As String = ""
#End Region


#End Region

End Class
