Imports Microsoft.VisualBasic
Imports ESCore11

Imports System.Web.UI.WebControls


Public Class afterPrint
    Inherits ESBasePage

    ''' <summary>
    ''' Failure state shared by the steps of Page_Load; when mbHasError ends up True, miErrNum and
    ''' msErrMsg are added to the JSON reply, and otherwise they are left out.
    ''' </summary>
    Private mbHasError As Boolean = False
    Private miErrNum As Integer = -1
    Private msErrMsg As String = "error"

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If (IsPostBack = False) Then
            ' This literal is always replaced by the serialized table before anything is written.
            Dim sRet As String = "{isOk:false,errNum:-22,errMsg:'error'}"
            Dim rvValues As Hashtable
            rvValues = New Hashtable

            If Session("conn") Is Nothing Then
                mbHasError = True
                ' With no connection in the session, code 60 and a localized message are reported
                ' and the print-time update is skipped.
                miErrNum = 60
                msErrMsg = mRm.GetString("S00272")
            Else
                Try

                    Dim rcId As String
                    '---------- 
                    rcId = Request.QueryString.Item("rcId")
                    Debug.Assert(Not String.IsNullOrEmpty(rcId))

                    Dim repCase1 As ESCore11.ESRepCase
                    repCase1 = New ESCore11.ESRepCaseClass
                    repCase1.connect(thisConn.m_state)
                    '-----

                    If repCase1.setPrintTime(rcId) = False Then
                        ' A False result keeps the default errNum -1 and errMsg "error".
                        mbHasError = True
                    End If
                    '--------

                    '-----------
                Catch ex As Exception
                    mbHasError = True
                    ' Any exception from connecting or updating is reported as code -34 with the
                    ' exception's own message.
                    miErrNum = -34
                    msErrMsg = ex.Message
                End Try

            End If

            ' For example, success yields only isOk true, while a failure also carries errNum and
            ' errMsg.
            rvValues.Add("isOk", Not mbHasError)
            If mbHasError Then
                rvValues.Add("errNum", miErrNum)
                rvValues.Add("errMsg", msErrMsg)
            End If

            sRet = publicCls.toJson(rvValues, False)
            Response.AppendHeader("xh-id", inc.mainfunc.getXHID(Request.Headers))
            Response.Write(sRet)
            Response.Flush()
            ' Response.End stops further page processing, so only the JSON body is sent.
            Response.End()
            Response.Close()
            
        End If


    End Sub

End Class
