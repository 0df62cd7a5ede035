Option Strict Off
Imports System
Imports System.Data
Imports System.Web

Public Class Main_FrameSet
    Inherits ESBasePage

    ''' <summary>
    ''' Collects the login banner text that is later stored in thisConn.loginInfoForShow and shown
    ''' by the head page.
    ''' </summary>
    Public message As String = ""

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If IsPostBack Then Return

        ' The outerLogin setting is read as a set of letter flags: U (or an empty setting) starts
        ' the banner with the user name, D appends the database, and A appends the application
        ' name.
        Dim sLgFmString As String = GetSettings("outerLogin", "").ToString()
        Dim iConid As Integer

        ' Refreshes the user name from the current userId; when GetOne fails, the name already in
        ' the state is kept.
        Dim pUser As New ESSa11.ESUser
        pUser.conn(thisConn.m_state)
        If pUser.GetOne(1, thisConn.m_state.userId, Nothing, False, False, False, False) Then
            thisConn.m_state.userName = pUser.Name
        End If

        If sLgFmString = "" Or sLgFmString.IndexOf("U") >= 0 Then
            '表示需要使用UserName时要进行研判UserName的编码（中文）是否正确
            message = rmFunc(mRm.GetString("S00206"), thisConn.m_state.userName)
        End If

        ' Agent login runs only for a numeric conid above zero: "12" sets iConid to 1, while "0",
        ' "-3" or "abc" leave it at 0, which tests as False below.
        If Not Request.QueryString("conid") Is Nothing Then
            If IsNumeric(Request.QueryString("conid")) Then
                If Request.QueryString("conid") > 0 Then
                    iConid = 1
                End If
            End If
        End If

        If iConid Then
            AgentLogin(Request.QueryString("conid"), sLgFmString)
        End If

        ' The D and A suffixes are appended after AgentLogin so that they also follow its
        ' replacement message.
        If sLgFmString.IndexOf("D") >= 0 Then
            message += " [" & thisConn.m_state.db & "]"
        End If
        If sLgFmString.IndexOf("A") >= 0 Then
            message += " (" & thisConn.loginAppName & ")"
        End If

        thisConn.loginInfoForShow = message
        Session("conn") = thisConn

        If Not mRm Is Nothing Then
            Page.DataBind()
        End If
    End Sub

    ''' <summary>
    ''' Switches the session to act as user uid on behalf of the logged-in user. OnBehalf must
    ''' succeed before any state changes; on failure, an error is reported and nothing is altered.
    ''' </summary>
    Private Sub AgentLogin(ByVal uid As Integer, Optional ByVal sOuterLogin As String = "")
        Dim sError As String = ""

        Dim fUser As New ESSa11.ESUser
        fUser.conn(thisConn.m_state)

        If fUser.GetOne(1, uid, Nothing, False, False, False, False) Then
            Dim pSesA As New ESSa11.ESSessions
            pSesA.conn(thisConn.m_state)
            If Not pSesA.OnBehalf(thisConn.m_state.sesId, uid) Then
                errWindow.errDebug(Me, pSesA.errNumber, pSesA.errDescription, True)
                Exit Sub
            End If

            thisConn.m_state.userId = fUser.Id
            thisConn.m_state.userName = fUser.Name

            ' The original identity is copied into the agent fields before userId and userName are
            ' overwritten; reversing this order would lose it.
            thisConn.m_login.agentId = thisConn.m_login.userId
            thisConn.m_login.agentName = thisConn.m_login.userName

            thisConn.m_login.userId = fUser.Id
            thisConn.m_login.userName = fUser.Name
            thisConn.m_login.userLogin = fUser.login

            thisConn.m_login.workAsAgent = -1
            thisConn.m_login.isAdmin = CType(fUser.isAdministrator, Integer)
            thisConn.m_login.isDeptAdmin = CType(fUser.isDeptAdmin, Integer)
            thisConn.m_login.isDesigner = CType(fUser.isDesigner, Integer)
            thisConn.m_login.isNoticeAdmin = CType(fUser.isNoticeAdmin, Integer)
            thisConn.m_login.isProcessAdmin = CType(fUser.isProcAdmin, Integer)

            ' These replacer fields make the head page hide its own and admin panels.
            thisConn.workByReplacer = True
            thisConn.replacerId = thisConn.m_login.agentId
            thisConn.replacerName = thisConn.m_login.agentName

            ' sError is also filled on success, so the switch is logged. When the user lookup
            ' fails, S00020 is logged only if a session connection exists.
            sError = rmFunc(mRm.GetString("S00501"), thisConn.replacerName, thisConn.m_state.userName)
            Session("conn") = thisConn

            message = rmFunc(mRm.GetString("S00504"), thisConn.replacerName, thisConn.m_state.userName)
            ' With the D or A flag, S00206 is appended with "@" removed.
            If sOuterLogin.IndexOf("D") >= 0 Or sOuterLogin.IndexOf("A") >= 0 Then
                message = message & mRm.GetString("S00206").Replace("@", "")
            End If
        Else
            If Not Session("conn") Is Nothing Then
                sError = mRm.GetString("S00020")
            End If
        End If

        If Not sError = "" Then
            AddLog(thisConn, mRm.GetString("S00290") & " - " & mRm.GetString("S00020"), sError)
        End If
        fUser = Nothing
    End Sub

End Class
