Option Strict Off
Imports System

Public Class main_Framemain
    Inherits ESBasePage

    ''' <summary>
    ''' Holds the query string, starting with "?", that is built from the incoming request before
    ''' Page.DataBind runs; it stays Nothing when op is absent or not one of the four handled
    ''' values.
    ''' </summary>
    Public sUrl As String

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If IsPostBack Then Return

        Dim sType As String = ""

        If Not Request.QueryString("op") Is Nothing Then
            ' Trimming and lowercasing let a value such as " ReadWI " match the branches below.
            sType = Request.QueryString("op").Trim.ToLower
        End If

        ' Only newcase omits rcId and wiId, and readcase omits wiId; readwi and readcase set
        ' isReadOnly=1, the others 0. Parameters are appended as received, so a missing one
        ' contributes an empty value.
        If sType = "newcase" Then
            sUrl = "?repref=" & Request.QueryString("repref") _
                            & "&aepUrl=preMain.aspx" & "&flag=B" & "&isReadOnly=0"
        ElseIf sType = "dowi" Then
            sUrl = "?repref=" & Request.QueryString("repref") _
                            & "&rcId=" & Request.QueryString("rcId") _
                            & "&wiId=" & Request.QueryString("wiId") _
                            & "&aepUrl=preMain.aspx" & "&isReadOnly=0" & "&flag=B"
        ElseIf sType = "readwi" Then
            sUrl = "?repref=" & Request.QueryString("repref") _
                            & "&rcId=" & Request.QueryString("rcId") _
                            & "&wiId=" & Request.QueryString("wiId") _
                            & "&flag=B" & "&aepUrl=preMain.aspx" & "&isReadOnly=1"
        ElseIf sType = "readcase" Then
            sUrl = "?repref=" & Request.QueryString("repref") _
                            & "&rcId=" & Request.QueryString("rcId") _
                            & "&flag=B" & "&aepUrl=preMain.aspx" & "&isReadOnly=1"
        End If

        If Not Session("conn") Is Nothing Then
            Dim sLgState As String = "1"
            Session("OuterLoginState") = sLgState  '标注为上级平台跳转进入
        End If

        Page.DataBind()
    End Sub

End Class
