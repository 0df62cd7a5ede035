Imports ESCore11
Imports Microsoft.Win32
Partial Class notice1
    Inherits ESBasePage
    Const sHTMLTag = "<html>"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Page.DataBind()
        If IsPostBack Then
        Else
            ' The id, rcId and DB query values default to empty strings. The page stops early when
            ' both id and rcId are empty.
            Dim sID As String = CType(Request.QueryString("id"), String)
            If sID Is Nothing Then
                sID = ""
            End If
            Dim rcId As String = Request.QueryString("rcId")
            If rcId Is Nothing Then rcId = ""
            Dim sDB As String = Request.QueryString("DB")
            If sDB Is Nothing Then sDB = ""
            If (sID Is Nothing OrElse sID.Length = 0) AndAlso (rcId Is Nothing OrElse rcId.Length = 0) Then Exit Sub


            ' '' '连接数据库
            Dim sServer As String = publicCls.GetSettings("Server", "")
            ' Uses the same lookup as the list page: the setting first, then the registry's
            ' DBServer value. Errors are reported with code -121.
            If sServer = "" Then
                '从注册表中得到SERVER地址
                Try
                    Dim oKey As Microsoft.Win32.RegistryKey
                    oKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Cynoren\Excel Server", False)
                    If Not (oKey Is Nothing) Then
                        sServer = CType(oKey.GetValue("DBServer"), String)
                        oKey.Close()
                    End If
                    oKey = Nothing
                Catch ex As Exception
                    errWindow.errDebug(Me, -121, ex.Message, True)
                End Try
            End If
            If sServer = String.Empty Then Exit Sub

            ' Reuses the session connection only when both its server and its db match. Otherwise
            ' it builds a new connection for this server, port and database.
            If Session("conn") Is Nothing OrElse Session("conn").m_state.server <> sServer OrElse _
                 Session("conn").m_state.db <> sDB Then
                ESVbPub.GetThisConn(thisConn, sServer, publicCls.GetSettings("Port", "7777"), sDB)
            Else
                thisConn = CType(Session("conn"), connInfo)
            End If
            ' Ensures a chart folder exists under the application root. It becomes the
            ' connection's work directory only when none is set.
            Dim sCW As String = Page.Server.MapPath("~") & "\chart\"
            If Not My.Computer.FileSystem.DirectoryExists(sCW) Then
                My.Computer.FileSystem.CreateDirectory(sCW)
            End If
            If String.IsNullOrEmpty(thisConn.m_state.workDir) Then
                thisConn.m_state.workDir = sCW
            End If

            ' A record view (rcId given) needs a local DB on the connection, so one is created
            ' when conn is Nothing.
            If rcId.Length > 0 AndAlso thisConn.conn Is Nothing Then
                localDB.NewDB(thisConn, "")
            End If

            Dim notice As ESCore11.ESNotice = New ESCore11.ESNoticeClass
            notice.conn(thisConn.m_state)

            ' Only an id without an rcId shows the notice inline. Any rcId, with or without an id,
            ' takes the transfer branch.
            If sID.Length > 0 And rcId.Length = 0 Then
                If Not notice.GetOne(1, sID) Then
                    Exit Sub
                End If

                ' A negative ValidDates value ends the request with the labels left unfilled.
                If notice.ValidDates < 0 Then
                    Exit Sub
                End If

                Me.lblTitle.Text = Server.HtmlEncode(notice.Title)
                Me.lblSend_Date.Text = CType(notice.CreTime.Date, String)
                Dim BodyContent As String = notice.content
                ' A body whose first six characters match "<html>" (ignoring case) goes through
                ' checkHtmlContent. Any other body is shown as escaped plain text, so "a <b>"
                ' becomes "a&nbsp&lt;b&gt;".
                If BodyContent.Length >= sHTMLTag.Length Then
                    If String.Compare(BodyContent.Substring(0, 6), sHTMLTag, True) = 0 Then
                        Me.lblBody.Text = publicCls.checkHtmlContent(BodyContent)
                    Else
                        Me.lblBody.Text = notice.content.Replace("<", "&lt;").Replace(">", "&gt;").Replace(vbCrLf, "<br>").Replace(" ", "&nbsp")
                    End If
                Else
                    ' Bodies shorter than the tag get the same plain-text escaping.
                    Me.lblBody.Text = notice.content.Replace("<", "&lt;").Replace(">", "&gt;").Replace(vbCrLf, "<br>").Replace(" ", "&nbsp")
                End If
            Else
                ' Saves "server,db" and the connection in session for main.aspx. Server.Transfer
                ' then hands it rcId with flag R, read-only, and ends this page's processing.
                Session("notice") = sServer & "," & sDB
                thisConn.m_state.server = sServer
                thisConn.m_state.db = sDB
                Session("conn") = thisConn

                Server.Transfer(String.Format("main.aspx?repref=&rcId={0}&flag=R&isReadOnly=1", rcId))


            End If
        End If
    End Sub

End Class
