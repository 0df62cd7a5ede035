' Writes the session's saved export parameters to a uniquely named .txt file in the chart folder
' and replies with JSON giving its download URL and file name. The chart folder sits beside this
' page's folder. The request's sPath is remembered in the ESWeb2 cookie for a year. The file name
' joins the seconds since midnight with a random hex token, and the URL is built from the current
' request's scheme, host, port and path. ESQry does the export through the session connection, and
' its failure codes come back in errNum.
Option Strict Off
Option Explicit On

Imports System
Imports System.Collections
Imports ESCore11
Imports System.Web.UI.Page

Imports System.Resources
Imports System.Security.Cryptography

Public Class getExportViewUrl
    Inherits ESBasePage


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim bIsExportAll As Boolean
        Dim odic As Hashtable = New Hashtable
        Dim esQry As ESQry
        Dim sPath As String
        Dim soutToJson As String = "{isOk:false,errNum:-2,errMsg:'error'}"
        Dim exporturl As String
        Dim sServer As String

        ' Response.End aborts the page here, so the later steps never run without a session
        ' connection.
        If Session("conn") Is Nothing Then
            odic.Add("isOk", False)
            odic.Add("errNum", -2)
            odic.Add("errMsg", mRm.GetString("S00272"))      '错误,提交不完整
            soutToJson = publicCls.toJson(odic, False)

            Response.AppendHeader("xh-id", inc.mainfunc.getXHID(Request.Headers))
            Response.Write(soutToJson)
            Response.Flush()
            Response.End()
            Response.Close()

        End If

        sPath = Request("sPath").Trim()
        If sPath = "" Then
            Exit Sub
        End If

        '写入cookie
        If Request.Cookies("ESWeb2") Is Nothing OrElse Request.Cookies("ESWeb2")("userPathView") = vbNullString OrElse Request.Cookies("ESWeb2")("userPathView") = "" Then
            Response.Cookies("ESWeb2")("userPathView") = Server.UrlEncode(sPath)
            Response.Cookies("ESWeb2").Expires = DateTime.Now.AddYears(1)
        Else  '设置过cookie
            If Server.UrlDecode(Request.Cookies("ESWeb2")("userPathView")).Equals(sPath) = False Then

                Response.Cookies("ESWeb2")("userPathView") = Server.UrlEncode(sPath)
                Response.Cookies("ESWeb2").Expires = DateTime.Now.AddYears(1)
            End If
        End If
        Dim oldDate As String
        ' Example: at 01:02:03.5, Timer gives 3723.5, so the name starts with 3723.5 followed by
        ' 32 lowercase hex digits.
        oldDate = CType(DateAndTime.Timer, String) & getRandomToken()      '记录当前时间（秒)和随机数

        Dim alert As String
        alert = String.Empty
        Dim sFilePath As String
        sFilePath = Server.MapPath("../chart") & "\"
        sFilePath = sFilePath & oldDate & ".txt"

        Dim sScheme As String = If(Request.IsSecureConnection, "HTTPS://", "HTTP://")
        If (Not Request.IsSecureConnection AndAlso Request.ServerVariables("SERVER_PORT") = "80") OrElse (Request.IsSecureConnection AndAlso Request.ServerVariables("SERVER_PORT") = "443") Then
            sServer = sScheme & Request.ServerVariables("SERVER_NAME") & Request.ServerVariables("URL")
        Else
            ' The port is left out of the link only for the scheme's default port (80 or 443).
            sServer = sScheme & Request.ServerVariables("SERVER_NAME") & ":" & Request.ServerVariables("SERVER_PORT") & Request.ServerVariables("URL")
        End If

        ' exportAll must be present and accepted by CBool, such as True, False or a number.
        bIsExportAll = CBool(Request.QueryString("exportAll").ToString)
        '导出
        '生成TXT文件
        esQry = New ESQryClass
        esQry.conn(thisConn.m_state)

        If esQry.getTxTFile(Session("exportPara").ToString, sFilePath, bIsExportAll) = False Then                 '从session中读取导出信息。
            odic.Add("isOk", False)
            ' Subtracting &H80040000 leaves the low part of the error code, for example &H80040005
            ' becomes 5.
            odic.Add("errNum", esQry.errNumber - &H80040000)
            odic.Add("errMsg", esQry.errDescription)
        Else
            oldDate = oldDate & ".txt"
            exporturl = sServer.ToLower().Replace("requesturl/getexportviewurl.aspx", "chart/" & oldDate.ToLower())
            odic.Add("isOk", True)
            odic.Add("sRturl", exporturl)
            odic.Add("sFileName", oldDate)
        End If

        esQry = Nothing
        soutToJson = publicCls.toJson(odic, False)
        Response.AppendHeader("xh-id", inc.mainfunc.getXHID(Request.Headers))
        Response.Write(soutToJson)
        Response.Flush()
        Response.End()
        Response.Close()

    End Sub

    ''' <summary>
    ''' Returns 16 cryptographically random bytes as 32 lowercase hex characters, with
    ''' BitConverter's dashes removed.
    ''' </summary>
    Private Shared Function getRandomToken() As String
        Dim bytes(15) As Byte
        Dim rng As RandomNumberGenerator = RandomNumberGenerator.Create()
        rng.GetBytes(bytes)
        Return BitConverter.ToString(bytes).Replace("-", "").ToLower()
    End Function

End Class
