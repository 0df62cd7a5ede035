Imports ESCore11
Imports Microsoft.Win32
Partial Class Appfunc_noticeList
    Inherits ESBasePage
    ''' <summary>
    ''' Builds the notice list only on the first request; a postback skips the lookup entirely.
    ''' </summary>
    Protected Sub Page_Load1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Page.DataBind()

        If IsPostBack Then
        Else

            ' '' '连接数据库
            Dim sServer As String = publicCls.GetSettings("Server", "")
            ' The server name comes from the "Server" app setting first and falls back to the
            ' local machine registry's DBServer value. A registry error is reported through
            ' errWindow.errDebug with code -121, and the server stays empty.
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
            ' With no server from either source the list is never built, so lblNotice and pList
            ' keep their markup defaults.
            If sServer = String.Empty Then Exit Sub

            Me.initNoticeList(sServer)

        End If
    End Sub

    Private Sub initNoticeList(ByVal sSvr As String)
        Dim noticelist As ESCore11.ESNoticeList = New ESCore11.ESNoticeListClass
        Dim numCount As Integer
        Dim newNotice As ESCore11.ESNotice
        Dim sID As String, sDB As String
        Dim sBuilder As New System.Text.StringBuilder
        Dim sRcId As String, sCreTime As String
        Dim sTitle As String
        Dim thisConn As connInfo
        ' Connects with the "Port" setting (7777 when unset) and an empty database name.
        ESVbPub.GetThisConn(thisConn, sSvr, publicCls.GetSettings("Port", "7777"), "")
        noticelist.conn(thisConn.m_state)
        ' A failed GetAll or an empty list exits before any markup is written, so pList is not
        ' made visible.
        If Not noticelist.GetAll(1, -1, "") Then
            Return

        End If

        numCount = noticelist.Count
        If numCount = 0 Then
            Exit Sub
        End If

        sBuilder.Append("<table>")
        ' Items are fetched by 1-based index passed as Object, from 1 through Count.
        For iCol As Integer = 1 To numCount
            newNotice = noticelist.Item(CObj(iCol))
            sID = newNotice.Id
            sRcId = newNotice.RcId
            sDB = newNotice.DB
            ' The title is cut to 50 characters before HTML-encoding, so entities added by
            ' encoding don't count toward the limit. An empty title becomes a non-breaking space
            ' so the link still has clickable text.
            sTitle = Server.HtmlEncode(Microsoft.VisualBasic.Left(newNotice.Title, 50))
            sCreTime = newNotice.CreTime.Date
            If sTitle.Length = 0 Then sTitle = "&nbsp;"
            ' Each query value is URL-encoded and then HTML-encoded for the attribute. Placeholder
            ' {4} is the date, {0}–{2} are id, rcid and DB, and {3} is the title.
            sBuilder.Append(String.Format("<tr><td  height='10' class='topiccontent'><h4>({4})&nbsp;·<a href='../Appfunc/notice1.aspx?id={0}&rcid={1}&DB={2}' target=_blank>{3}</a></h4></td>", Server.HtmlEncode(Server.UrlEncode(sID)), Server.HtmlEncode(Server.UrlEncode(sRcId)), Server.HtmlEncode(Server.UrlEncode(sDB)), sTitle, Server.HtmlEncode(sCreTime)))
        Next
        '' ''显示出panel
        Me.pnlNoticeList.Visible = False

        sBuilder.Append("</table>")
        Me.lblNotice.Text = sBuilder.ToString
        Me.pList.Visible = True
    End Sub

End Class
