' Answers a picture request with a JSON object that always has isOk, and also errNum and errMsg
' when something failed. At Init the session's table of book parameters is loaded, so Page_Load
' can look up a workbook by the query key k. Page_Load checks for a session connection and
' branches on the posted flag. It fills a Hashtable with the result, then serializes it and ends
' the response with an xh-id header.
Imports System
Imports System.Collections
Imports System.Diagnostics
Imports System.Web.UI.Page
Imports System.Resources

Public Class RequestUrl_GetPicFile
    Inherits ESBasePage

#Region " Web 窗体设计器生成的代码 "

    Private moBaseBook As BaseBook
    Private mbHasError As Boolean = False
    Private miErrNum As Integer = -1
    Private msErrMsg As String = "error"
    Private thisBookKey As String
    Private mhBookDatas As Hashtable   '保存工作簿打开参数集的集合

    ''' <summary>
    ''' Values of the posted flag field: 1 returns a picture URL under src, 2 returns the processed
    ''' list under arrFill.
    ''' </summary>
    Enum EnumCallReason
        kGetFileFowShow = 1
        kGetFilesAfterSelectedNoExpendForm = 2
    End Enum

    Protected Sub Page_Init1(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Init
        mhBookDatas = CType(Session("bookDatas"), Hashtable)
    End Sub

#End Region
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim soutToJson As String = "{isOk:false,errNum:-22,errMsg:'error'}"
        Dim oHashTable As New Hashtable
        ' Without a session connection nothing is looked up, and the reply carries errNum 60.
        If Session("conn") Is Nothing Then
            mbHasError = True
            miErrNum = 60
            msErrMsg = mRm.GetString("S00272")
        Else

            Try
                Dim iCallReason As EnumCallReason
                Dim sFilePath As String
                Dim fileUrl As String
                Dim passValue As ArrayList

                ' A missing or non-numeric flag makes this conversion throw, which the handler
                ' below reports as errNum -45 with the exception text.
                iCallReason = CType(Request.Form.Item("flag"), Integer)

                If (iCallReason = EnumCallReason.kGetFileFowShow) Then
                    '获取缩略图 "picFiles"
                    sFilePath = Request.Form.Item("picNo")
                    '返回Url
                    fileUrl = ExcelView.GetPicFileToLocal(sFilePath, thisConn, "")
                    oHashTable.Add("src", fileUrl)

                ElseIf (iCallReason = EnumCallReason.kGetFilesAfterSelectedNoExpendForm) Then
                    '获取图片恢复原状后的文件回传到excel
                    thisBookKey = Request.QueryString("k")
                    moBaseBook = New BaseBook(thisConn, Me.mhBookDatas(thisBookKey), True)
                    passValue = publicCls.JSONto(Request.Form.Item("data"))
                    ExcelView.GetPicAfterSelected(thisBookKey, thisConn, Me, passValue)
                    oHashTable.Add("arrFill", passValue)
                Else
                    ' Debug.Assert is only compiled into debug builds, so elsewhere an unknown
                    ' flag gets isOk true with no other keys.
                    Debug.Assert(False)
                End If

            Catch ex As Exception
                mbHasError = True
                miErrNum = -45
                msErrMsg = ex.Message
            End Try

        End If
        oHashTable.Add("isOk", Not mbHasError)
        If (mbHasError) Then
            oHashTable.Add("errNum", miErrNum)
            oHashTable.Add("errMsg", msErrMsg)
        End If
        soutToJson = publicCls.toJson(oHashTable, False)
        Response.AppendHeader("xh-id", inc.mainfunc.getXHID(Request.Headers))
        Response.Write(soutToJson)
        Response.Flush()
        Response.End()
        Response.Close()
    End Sub

End Class
