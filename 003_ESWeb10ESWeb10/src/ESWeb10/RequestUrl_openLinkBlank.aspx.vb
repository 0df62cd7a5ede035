Option Explicit On
Option Strict On
Imports ESWeb10.ESWeb10
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace Global.ESWeb10

    Public Class RequestUrl_openLinkBlank
        Inherits System.Web.UI.Page

        Protected Sub Page_PreLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreLoad

            If Not IsPostBack Then
                Dim url As String = Request.QueryString("newUrl")
                If String.IsNullOrEmpty(url) Then
                    GoTo JumpToEnd
                End If

                url = url.Replace("|", "&")
                ' Only a link that openLink hands over by Server.Transfer is followed; a request
                ' straight to this page is redirected nowhere.
                If Context.Handler Is Me Then
                    GoTo JumpToEnd
                End If
                Response.Redirect(url)

            End If

JumpToEnd:
            Response.Write("<script type='text/javascript' language='javascript'>window.opener=null;window.close()</script>")
        End Sub

    End Class

End Namespace
