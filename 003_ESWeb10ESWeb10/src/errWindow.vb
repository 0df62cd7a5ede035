' Builds client-side script or a JSON error reply from server code for a Web Forms page. errDebug
' reports an error number and message either as a popup window on a showError page or as a
' JavaScript alert. innerScript wraps any script text in a script tag. Both register their output
' with the page's ClientScript manager under a key, where a repeat of the same type and key is
' ignored. ResponseErr instead writes the error straight into the response and ends it.
Imports System.Text
Imports System.Web.UI
Public Class errWindow

    Public Shared Sub errDebug(ByRef page As Page, ByVal errNumber As String, ByVal errmessage As String, Optional ByVal showType As Boolean = True)
        Dim rm As System.Resources.ResourceManager
        rm = page.Application("RM")

        Dim str As New StringBuilder
        str.Append("<script type='text/javascript' language='javascript'>" & vbCrLf)
        errmessage = PubWeb.instead(errmessage, 2)

        Dim retStr, webUrl As String
        With str
            If showType Then
                webUrl = page.TemplateSourceDirectory
                If webUrl.Length > 1 Then If Left(webUrl, 1) <> "/" Then webUrl = webUrl & "/"
                .Append("window.open(""")
                ' The lowercase directory is matched by substring, so "/sales" also matches "/sa".
                ' For example, "/App/Sys" contains "/sys" and gets "../Main/showError.aspx", while
                ' a page outside these folders uses "Main/showError.aspx".
                If InStr(webUrl.ToLower(), "/appfunc") > 0 Or InStr(webUrl.ToLower(), "/main") > 0 Or _
                    InStr(webUrl.ToLower(), "/sa") > 0 Or InStr(webUrl.ToLower(), "/temp") > 0 Or _
                    InStr(webUrl.ToLower(), "/requesturl") > 0 Or InStr(webUrl.ToLower(), "/sys") > 0 Or _
                    InStr(webUrl.ToLower(), "/externallink") > 0 Or InStr(webUrl.ToLower(), "/agent") > 0 Then
                    .Append("../Main/showError.aspx?errMessage=")
                Else
                    .Append("Main/showError.aspx?errMessage=")
                End If
                .Append(page.Server.UrlEncode(errmessage))
                .Append("&errNumber=")
                .Append(page.Server.UrlEncode(errNumber))
                .Append(""",""errorPage"",""width=400,height=300,resizable=yes"");" & vbCrLf & "<")
            Else
                .Append("alert(""")
                .Append(Global.ESWeb10.Resources.res.S00066)
                ' JavaScriptStringEncode escapes quotes and backslashes, so the values cannot end
                ' the alert's string literal early.
                .Append(System.Web.HttpUtility.JavaScriptStringEncode(errNumber))
                .Append("\n")
                .Append(Global.ESWeb10.Resources.res.S00067)
                ' CRLF is turned into LF before encoding, so each line break becomes one "\n" in
                ' the alert text.
                .Append(System.Web.HttpUtility.JavaScriptStringEncode(Replace(errmessage, vbCrLf, vbLf)))
                .Append("\n"")" & vbCrLf & "<")
            End If
            .Append("/script>" & vbCrLf)
            retStr = .ToString()
        End With

        If Not page.ClientScript.IsClientScriptBlockRegistered("errClientScript") Then
            page.ClientScript.RegisterStartupScript(page.GetType(), "errClientScript", retStr)
        End If
    End Sub


    Public Shared Sub innerScript(ByRef page As Page, ByVal scriptContent As String, Optional ByVal scriptName As String = "JavaScript", Optional ByVal ScriptId As String = "showMsgClientScript", Optional ByVal isDefer As Boolean = True, Optional ByVal scriptType As Integer = 0)
        Dim str As New StringBuilder
        Dim retStr As String

        With str
            If isDefer Then
                .Append("<script type=text/" & scriptName & " language=" & scriptName & " defer>" & vbCrLf)
            Else
                .Append("<script type=text/" & scriptName & " language=" & scriptName & ">" & vbCrLf)
            End If
            .Append(scriptContent)
            .Append(vbCrLf & "<")
            .Append("/script>" & vbCrLf)
            retStr = .ToString()
        End With

        ' A scriptType of 0 registers a client script block, emitted near the top of the form. Any
        ' other value registers a startup script, emitted at the end of the form.
        If scriptType = 0 Then
            page.ClientScript.RegisterClientScriptBlock(page.GetType(), ScriptId, retStr)
        Else
            page.ClientScript.RegisterStartupScript(page.GetType(), ScriptId, retStr)
        End If


    End Sub


    Public Shared Sub ResponseErr(ByRef page As Page, ByVal errNum As Long, ByVal errDesc As String)
        Dim hst As Hashtable = New Hashtable()
        hst.Add("isOk", False)
        hst.Add("errNum", errNum)
        hst.Add("errMsg", errDesc)
        Dim str As String = publicCls.toJson(hst, False)
        ' The header is added before Write and Flush because headers go out with the first flushed
        ' output.
        page.Response.AppendHeader("xh-id", inc.mainfunc.getXHID(page.Request.Headers))
        page.Response.Write(str)
        page.Response.Flush()
        page.Response.End()
        page.Response.Close()
        End Sub
End Class
