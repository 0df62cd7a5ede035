' Deletes one named file from the chart folder for a session that has a connection, and replies in
' JSON.
Imports ESWeb10.ESWeb10.inc

Public Class delFile
    Inherits ESBasePage
    Dim mhBookDatas As Hashtable

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Dim bRes As New Hashtable
        Dim sRes As String
        sRes = "{isOk:false,errNum:-2,errMsg:'error'}"

        ' Response.End below stops the page, so no deletion is attempted without a connection.
        If Session("conn") Is Nothing Then
            bRes.Add("isOk", False)
            bRes.Add("errNum", -2)
            bRes.Add("errMsg", mRm.GetString("S00272"))

            sRes = toJson(bRes)
            Response.AppendHeader("xh-id", mainFunc.getXHID(Request.Headers))
            Response.Write(sRes)
            Response.Flush()

            Response.End()
            Response.Close()
        End If

        ' An empty name writes no reply at all.
        If Request("sfN").Trim = "" Then

        Else
            Dim sFn As String
            sFn = Request("sfN").Trim
            ' Names containing a backslash, slash or colon are not deleted, so only files directly
            ' in the chart folder can be removed.
            Dim bPlainName As Boolean = sFn.IndexOfAny(New Char() {"\"c, "/"c, ":"c}) < 0
            sFn = Server.MapPath("../chart") & "\" & sFn
            If bPlainName AndAlso System.IO.File.Exists(sFn) Then
                System.IO.File.Delete(sFn)
            End If
            ' The reply reports success whether or not a file was found and deleted.
            bRes.Add("isOk", True)
            bRes.Add("bOk", True)
            sRes = toJson(bRes)
            Response.AppendHeader("xh-id", mainFunc.getXHID(Request.Headers))
            Response.Write(sRes)
            Response.Flush()
            Response.End()
            Response.Close()
        End If
    End Sub

End Class
