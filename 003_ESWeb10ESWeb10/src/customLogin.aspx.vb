' Logs a user in to the server through an ESSa11 agent and answers with a small JSON result.
' Page_Load first checks whether the session already holds a connection for the same login and
' database. If so, it counts one more use and replies at once; otherwise it logs out and calls
' submit with the posted password, verify flag and operation. submit performs the agent login,
' stores the connection and login state on thisConn, rejects some editions and states, and reports
' failures through doError, whose flag and message Page_Load turns into the reply.
Imports Microsoft.web.UI.WebControls
Imports ESCommon
Imports ESWeb10.ESWeb10.inc

Partial Public Class RequestUrl_customLogin
    Inherits ESBasePage

    ''' <summary>
    ''' Set only by doError; Page_Load reads it after submit to build the reply.
    ''' </summary>
    Dim mbHasError As Boolean = False
    Dim msErrorDesc As String = ""

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Dim sLogin As String = ""
        Dim sPassword As String = ""
        Dim sServerName As String = ""
        Dim sDBName As String = ""
        Dim sOpType As String = ""

        If Not Request.Form("uLogin") Is Nothing Then
            sLogin = Request.Form("uLogin")
        End If
        If Not Request.Form("uDB") Is Nothing Then
            sDBName = Request.Form("uDB")
        End If


        ' All work happens on the first request; a postback produces no output from this handler.
        If Not IsPostBack Then
            Dim hs As New Hashtable
            Dim sRes As String = "{isOk:false,errNum:-2,errMsg:'error'}"

            If Not Session("conn") Is Nothing Then
                thisConn = Session("conn")
                ' Login names are compared case-insensitively, and an empty uDB accepts whatever
                ' database the existing connection uses. For example, "ADMIN" with no uDB reuses a
                ' session opened as "admin".
                If sLogin.ToLower = thisConn.UserLoginName.ToLower AndAlso (sDBName = "" OrElse sDBName.ToLower = thisConn.m_state.db.ToLower) Then
                    thisConn.connCount = thisConn.connCount + 1
                    Session("conn") = thisConn

                    hs.Add("isOk", True)

                    sRes = toJson(hs)
                    Response.AppendHeader("xh-id", mainFunc.getXHID(Request.Headers))
                    Response.Write(sRes)
                    Response.Flush()

                    Response.End()
                    Response.Close()
                    Return
                End If
                ' A session connection for a different user or database is dropped before logging
                ' in again.
                logout(Me)
            End If


            Dim iVerify As Integer = 1
            ' The verify flag defaults to 1, and any non-numeric value or any number other than 0
            ' or 1 also becomes 1.
            If Not Request.Form("uVerify") Is Nothing AndAlso IsNumeric(Request.Form("uVerify")) Then
                iVerify = CInt(Request.Form("uVerify"))
            End If
            If iVerify <> 0 And iVerify <> 1 Then
                iVerify = 1
            End If

            If Not Request.Form("uPwd") Is Nothing Then
                sPassword = Request.Form("uPwd")
            End If
            If Not Request.Form("uOp") Is Nothing Then
                sOpType = Request.Form("uOp")
            End If

            ' The server name comes only from settings, never from the request.
            sServerName = GetSettings("Server", "")

            If Not mbHasError Then
                submit(sLogin, sPassword, iVerify, sServerName, sDBName, sOpType)
            End If

            hs.Add("isOk", Not mbHasError)
            If mbHasError Then
                If msErrorDesc Is Nothing Then msErrorDesc = mRm.GetString("S00023")
                hs.Add("errMsg", msErrorDesc)
            End If

            sRes = toJson(hs)
            Response.AppendHeader("xh-id", mainFunc.getXHID(Request.Headers))
            Response.Write(sRes)
            Response.Flush()

            Response.End()
            Response.Close()
        End If
    End Sub

    ''' <summary>
    ''' Every failure returns early, so the closing ESVbPub.login call runs only after a login that
    ''' passed every check.
    ''' </summary>
    Private Sub submit(ByVal sUid As String, ByVal sPwd As String, ByVal iVerify As Integer, Optional ByVal sServer As String = "", Optional ByVal sDB As String = "", Optional ByVal sOP As String = "")
        Dim ESAgent As ESSa11.ESAgent

        Dim iKeyNo As Integer
        Dim bNoFW As Boolean
        Dim ConnState As ESCommon.CESType_ConnState
        Dim lginState As ESCommon.CESType_LoginState
        Dim sVersion As String

        If Not Session("conn") Is Nothing Then
            logout(Me)
        End If

        If sUid = "" Then
            doError(mRm.GetString("S00603"))
            Return
        End If

        '2.创建Agent----'connect to SA11,to get a connection----login----conn----AFTER connect,acquire the connection or there is an error:

        ESAgent = New ESSa11.ESAgentClass
        sVersion = GetReg("version")
        bNoFW = False
        Try
            ' A verify value of 0 selects key number 2, and a value of 1 selects key number 1.
            If iVerify = 0 Then
                iKeyNo = 2
            End If
            If iVerify = 1 Then
                iKeyNo = 1
            End If

            'create conn: include clientIP and hostname.
            Dim sHostName As String
            sHostName = Request.UserHostName
            Dim sIpInfo As String = Request.UserHostAddress
            Dim sClientIP As String
            ' The client address sent to the agent is built by GetIp from the request's host
            ' address and host name.
            sClientIP = GetIp(sIpInfo, sHostName)
            ' The port comes from the "Port" setting and defaults to 7777. A failed login appends
            ' the agent's own error text to the general message.
            If ESAgent.login(sServer, CInt(GetSettings("Port", "7777")), sDB, sUid, sPwd, ConnState, lginState, bNoFW, CESEnum_AppNo.App_Server, sVersion, iKeyNo, , , sClientIP, sHostName) <> True Then
                doError(mRm.GetString("S00023") & ESAgent.errDescription)
                Return
            End If
            ''---------------------------------------------EO create conn.

            'thpe=>cnnState:
            thisConn.m_state = ConnState

            thisConn.m_login = lginState

            Dim lEdition As Short = lginState.edition()
            ' This edition is refused: any server session it opened is terminated and the web
            ' session is abandoned before the generic error is set.
            If lEdition = CESEnum_Edition.EDITION_NEWBEE Then
                If thisConn.m_state.sesId <> "" Then
                    ESVbPub.TerminateSession(thisConn)
                    Me.Session.Abandon()
                End If
                doError()
                Return
            End If

            If bNoFW = True Then
                doError(mRm.GetString("S00023") & mRm.GetString("S00289"))
                Return
            End If

        Catch depErr As Exception
            ' Errors here go to errDebug with their message, source and stack trace, and the
            ' method returns without calling ESVbPub.login.
            errDebug(Me, -229, depErr.Message & depErr.Source & depErr.StackTrace)
            Return
        Finally
            ' Releases the agent on every path, including the early returns inside Try.
            ESAgent = Nothing

        End Try

        '``````````````````````````````````````````````````````````````````````````````````````````````````````````````````````````````````
RTN:
        'environment.
        ESVbPub.login(thisConn, sOP = "login", Me, Me.Page.Server.MapPath("../chart") & "\")
        
    End Sub

    ''' <summary>
    ''' Sets the error flag and keeps the given text, or the general message S00023 when called
    ''' without one.
    ''' </summary>
    Sub doError(Optional ByVal sError As String = "")
        mbHasError = True
        If sError = "" Then
            msErrorDesc = mRm.GetString("S00023")
        Else
            msErrorDesc = sError
        End If


    End Sub

End Class
