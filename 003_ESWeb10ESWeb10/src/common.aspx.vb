Imports System.Web.HttpContext
Imports System.Configuration
Imports ESWeb10.ESWeb10.inc

Partial Public Class common
    Inherits ESBasePage

    ''' <summary>
    ''' Every request must first find Session("conn") set; without it the page answers with errNum
    ''' 60 and the localized message S00272, then stops before any opType is read.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Session("conn") Is Nothing Then
            Dim bRes As New Hashtable
            bRes.Add("isOk", False)
            bRes.Add("errNum", 60)
            bRes.Add("errMsg", mRm.GetString("S00272"))

            Dim sRes As String
            sRes = toJson(bRes)
            ' The xh-id header is computed from the request headers by mainFunc.getXHID and is
            ' sent on the no-session, flush-failure and flush-success replies, but not on
            ' getClientConfig.
            Response.AppendHeader("xh-id", mainFunc.getXHID(Request.Headers))
            Response.Write(sRes)
            Response.Flush()

            ' Response.End ends page processing here, so a request without a session never reaches
            ' the opType dispatch below.
            Response.End()
            Response.Close()
        End If
        ' The key "k" comes from the query string, not the form, and only the flush branch uses
        ' it; it is Nothing when absent.
        Dim sBKey As String = Request.QueryString.Item("k")

        Dim opType As String
        opType = Request.Form.Item("opType")

        ' An unrecognised opType writes no response body.
        If opType = "getClientConfig" Then
            Dim bRes As New Hashtable
            bRes.Add("isOk", True)
            ' The config goes in as a nested table, so toJson serializes it inside the
            ' clientConfig entry.
            bRes.Add("clientConfig", getClientConfig())

            Response.Write(toJson(bRes))
            Response.Flush()

            Response.End()
            Response.Close()
        ElseIf opType = "setClientConfig" Then
            ' This branch answers with plain text rather than JSON and returns without ending the
            ' response.
            Response.Write("Not implemented yet.")
            Return
        ElseIf opType = "flush" Then
            ' Merges client edits into the session book for key "k"; a failure is reported as
            ' errNum 71.
            Dim oJson As Object = Request.Form.Item("data")
            Dim bRes As New Hashtable
            Try
                mainFunc.joinClnArrvToSession(oJson, Me.Page, sBKey)
            Catch oErr As Exception
                bRes.Add("isOk", False)
                bRes.Add("errNum", 71)
                bRes.Add("errMsg", oErr.Message)

                Dim sRes1 As String
                sRes1 = toJson(bRes)
                Response.AppendHeader("xh-id", mainFunc.getXHID(Request.Headers))
                Response.Write(sRes1)
                Response.Flush()

                Response.End()
                Response.Close()
                Return
            End Try

            ' Success reports only isOk; the merged session data is not sent back.
            bRes.Add("isOk", True)

            Response.AppendHeader("xh-id", mainFunc.getXHID(Request.Headers))
            Response.Write(toJson(bRes))
            Response.Flush()

            Response.End()
            Response.Close()
        End If
    End Sub

    ''' <summary>
    ''' bufferSize is 50 unless the BufferSize app setting exists; a non-numeric setting makes CInt
    ''' throw.
    ''' </summary>
    Private Function getClientConfig() As Hashtable
        Dim bufferSize As Integer
        Dim bRes As New Hashtable

        ' For example, BufferSize="200" yields 200, and no setting yields 50.
        bufferSize = 50
        If Not ConfigurationManager.AppSettings("BufferSize") Is Nothing Then
            bufferSize = CInt(ConfigurationManager.AppSettings("BufferSize"))
        End If
        bRes.Add("bufferSize", bufferSize)

        getClientConfig = bRes
    End Function

End Class
