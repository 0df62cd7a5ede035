Option Strict Off
Option Explicit On

Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Public Class Main_head
    Inherits ESBasePage

    Protected WithEvents pnlOwn As HtmlGenericControl
    Protected WithEvents pnlMenuSys As HtmlGenericControl

    Public sShowInfo As String = String.Empty
    Public m_sLoginInfoForShow As String = ""

    ''' <summary>
    ''' Runs on every request. The showVersion setting defaults to "1", so version text is built
    ''' unless it is set otherwise.
    ''' </summary>
    Protected Sub Page_Load1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If GetSettings("showVersion", "1") = "1" Then
            ShowVersionInfo()
        End If

        m_sLoginInfoForShow = thisConn.loginInfoForShow
        If Not mRm Is Nothing Then
            Page.DataBind()
        End If

        If Not IsPostBack Then
            ' Set only on first load: the system menu needs a session connection, an admin flag
            ' other than 0 and no replacer mode, while pnlOwn needs only the first and last. The
            ' trailing AndAlso True does not change the result.
            pnlMenuSys.Visible = CBool(Not Session("conn") Is Nothing _
                                        AndAlso thisConn.m_login.isAdmin <> 0 _
                                        AndAlso (thisConn.workByReplacer = False)) _
                                        AndAlso True

            pnlOwn.Visible = CBool(Not Session("conn") Is Nothing _
                                        AndAlso (thisConn.workByReplacer = False)) _
                                        AndAlso True
        End If

    End Sub

    ''' <summary>
    ''' Builds title, version, edition and license, separated by CRLF pairs, into sShowInfo; the
    ''' caller ignores the return value.
    ''' </summary>
    Private Function ShowVersionInfo() As String
        Dim str As String
        Dim reged As String
        Dim regversion As String


        reged = GetReg("edition")
        regversion = GetReg("version")

        str = String.Empty
        ' Edition codes map as 1 to SE, 2 to EE and 3 to UE, so "4" or "x" both give Unknown
        ' Edition.
        If IsNumeric(reged) Then
            If reged = "1" Then
                str = "SE"
            ElseIf reged = "2" Then
                str = "EE"
            ElseIf reged = "3" Then
                str = "UE"
            Else
                str = "Unknown Edition"
            End If
        Else
            str = "Unknown Edition"
        End If

        sShowInfo = m_sTitle + Chr(13) + Chr(10) + Chr(13) + Chr(10)

        sShowInfo = sShowInfo + "Version：" + regversion + Chr(13) + Chr(10) + Chr(13) + Chr(10)

        sShowInfo = sShowInfo + str + Chr(13) + Chr(10)

        ' A license count of -1 prints Unlimited, and any other value is printed as the number.
        sShowInfo &= "License：" & IIf(thisConn.m_login.un = -1, "Unlimited", thisConn.m_login.un)
        Return sShowInfo
    End Function
End Class
