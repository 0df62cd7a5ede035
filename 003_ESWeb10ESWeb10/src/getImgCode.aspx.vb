' Serves a verification image and checks the code typed against it, always answering with JSON.
' Page_Load validates the sType query value and starts from the vfWebCfig defaults, which the
' verifyCodeAtLogin app setting can override. It then either draws a new image (type 0) or
' compares the submitted sSendVfCode with the code kept in session (type 1). The session keys
' ImgCode and ImgPath link the two calls: the first stores the code and the saved GIF path, and
' the second reads the code and deletes the GIF on a match. Every error reply is written by
' subExitPage, which ends the response.
Option Strict Off
Option Explicit On 

Public Class getImgCode
    Inherits ESBasePage

    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '初始化验证码图片
        Dim iSendOprType As Integer

        PubWeb.DeleteOldFileInDir(Server.MapPath("../chart"))

        Dim oHashTable As New Hashtable

        Dim soutToJson As String = "{isOk:false,errNum:-2,errMsg:'error'}"

        'get draw the verify img par

        If (Request.QueryString("sType") = vbNullString OrElse Request.QueryString("sType") = "") Then
            ' subExitPage ends the response, so code after a failed check does not run.
            subExitPage(False, 484, mRm.GetString("S00484"))
        End If

        ' IsNumeric is checked first, so a non-numeric sType never reaches the numeric comparison;
        ' only type 1 requires sSendVfCode.
        If IsNumeric(Request.QueryString("sType")) AndAlso (Request.QueryString("sType") = SendOprType.GetVerity) Then
            If (Request.QueryString("sSendVfCode") = vbNullString OrElse Request.QueryString("sSendVfCode") = "") Then
                subExitPage(False, 479, mRm.GetString("S00479"))
            End If

        End If

        Dim fVFShow As Integer
        Dim fVFCodeNum As Integer
        Dim fVFCodeMode As Integer
        Dim fVFMode As Integer

        ' Defaults from vfWebCfig: display 1, four characters, character mode 1, verify mode 0.
        fVFShow = CDbl(vfWebCfig.vfShow)        'default
        fVFCodeNum = CDbl(vfWebCfig.vfCodeNum)        'default
        fVFCodeMode = CDbl(vfWebCfig.vfCodeMode)        'default
        fVFMode = CDbl(vfWebCfig.vfMode)        'default


        Try
            iSendOprType = CInt(Request.QueryString("sType"))
            Dim strVF As String
            strVF = System.Configuration.ConfigurationManager.AppSettings("verifyCodeAtLogin")
            If strVF = Nothing Then
                '配置文件中没有配置的，将还是使用之前默认的配置

            Else
                Dim arrstr As Array
                ' The setting should hold four comma-separated integers: display, count, character
                ' mode and verify mode. For example, 1,6,2,1 gives six characters, mode 2 and
                ' verify mode 1, while 1,,2,1 keeps the default count of 4. A non-integer item
                ' throws and is reported as errNum -2.
                arrstr = strVF.Split(",")
                If arrstr.Length < 4 Then
                    subExitPage(False, 486, mRm.GetString("S00486")) '配置信息不完整
                Else
                    '显示验证码否
                    If arrstr(0) <> Nothing And arrstr(0) <> "" Then
                        fVFShow = CInt(arrstr(0))
                    End If
                    '验证码个数
                    If arrstr(1) <> Nothing And arrstr(1) <> "" Then
                        fVFCodeNum = CInt(arrstr(1))
                    End If
                    '验证码类型
                    If arrstr(2) <> Nothing And arrstr(2) <> "" Then
                        fVFCodeMode = CInt(arrstr(2))
                    End If
                    If arrstr(3) <> Nothing And arrstr(3) <> "" Then
                        fVFMode = CInt(arrstr(3))
                    End If
                End If

            End If '从配置文件中获取配置

        Catch ex As Exception
            subExitPage(False, -2, ex.Message)
        End Try

        Dim clImgCode As New ESImgCode

        ' Type 0 first deletes the GIF saved by this session's previous image request, then draws
        ' a new one.
        If (iSendOprType = SendOprType.GetImg) Then
            '希望获取图片,删掉原来的图片文件
            If Session("ImgPath") <> Nothing Then subDelImgFile(CStr(Session("ImgPath")))

            Try
                ESImgCode.CharNum = fVFCodeNum
                ESImgCode.CharMode = fVFCodeMode

                ' A nonzero sWidth sets the width; otherwise it is 0, and sHeight below follows
                ' the same rule.
                If (Request.QueryString("sWidth") <> vbNullString) And (CDbl(Request.QueryString("sWidth")) <> 0) Then
                    ESImgCode.ImgWidth = CInt(CStr(Request.QueryString("sWidth")).Trim)
                Else
                    ESImgCode.ImgWidth = 0
                End If

                If (Request.QueryString("sHeight") <> vbNullString) And (CDbl(Request.QueryString("sHeight")) <> 0) Then
                    ESImgCode.ImgHeight = CInt(CStr(Request.QueryString("sHeight")).Trim)
                Else
                    ESImgCode.ImgHeight = 0
                End If

                If ESImgCode.CreateImg() Then
                    Dim oImg As System.Drawing.Image
                    Dim GIFName As String
                    Dim VFCode As String
                    ' A GUID in N format is 32 hex digits with no dashes, so each saved GIF gets
                    ' its own name in the chart folder.
                    GIFName = Guid.NewGuid().ToString("N")
                    VFCode = ESImgCode.Code
                    Session("ImgCode") = ESImgCode.Code
                    oImg = ESImgCode.Img
                    '生成文件目录
                    oImg.Save(Server.MapPath("../chart/" & GIFName & ".gif"), System.Drawing.Imaging.ImageFormat.Gif)
                    ' Keeping the full disk path lets the next image request or a successful check
                    ' delete this file, while the reply gives only the chart-relative path.
                    Session("ImgPath") = Server.MapPath("../chart/" & GIFName & ".gif")
                    oImg = Nothing
                    clImgCode = Nothing
                    oHashTable.Add("isOk", True)

                    oHashTable.Add("oImg", "chart/" & GIFName & ".gif")
                    soutToJson = publicCls.toJson(oHashTable, False)
                    Response.Write(soutToJson)
                Else  '结果为FALSE

                    Dim soutString As String
                    ' The image class's own error text is preferred, and the resource message is
                    ' used only when it reports no error number.
                    If ESImgCode.ErrNumber <> 0 Then
                        soutString = ESImgCode.ErrDescription
                    Else
                        soutString = mRm.GetString("S00478")     '生成验证图失败。
                    End If
                    clImgCode = Nothing
                    subExitPage(False, -2, soutString)
                End If
            Catch ex As System.Threading.ThreadAbortException
                Throw
            Catch ex As Exception

                clImgCode = Nothing
                subExitPage(False, -2, ex.Message)
            Finally
                Response.Flush()
                Response.End()
                Response.Close()
            End Try
        ElseIf (iSendOprType = SendOprType.GetVerity) Then

            If Session("ImgCode") = Nothing Then
                clImgCode = Nothing
                subExitPage(False, 480, mRm.GetString("S00480"))      '验证码不存在
            Else
                ESImgCode.VerityMode = fVFMode
                ' Compares the stored code with the trimmed input under the configured verify
                ' mode; a match deletes the GIF and replies isOk true with errNum 0.
                If ESImgCode.GetVerity(CStr(Session("ImgCode")), Request.QueryString("sSendVfCode").Trim) = True Then
                    clImgCode = Nothing
                    If Session("ImgPath") <> Nothing Then subDelImgFile(CStr(Session("ImgPath")))
                    subExitPage(True, 0, "")
                Else
                    clImgCode = Nothing
                    subExitPage(False, 481, mRm.GetString("S00481"))  '验证失败
                End If
            End If
        Else
            ' Any numeric sType other than 0 or 1 is rejected here, while a non-numeric one
            ' already failed at CInt with errNum -2.
            subExitPage(False, 485, mRm.GetString("S00485"))      '不被支持的送出命令
        End If

    End Sub

    ''' <summary>
    ''' Always writes all three keys isOk, errNum and errMsg, then ends the request, so code after a
    ''' call does not run.
    ''' </summary>
    Private Sub subExitPage(ByVal isOK As Boolean, ByVal errNum As Integer, ByVal errMsg As String)

        Dim oHashTable As New Hashtable
        Dim soutToJson As String = "{isOk:false,errNum:-2,errMsg:'error'}"

        oHashTable.Add("isOk", isOK)
        oHashTable.Add("errNum", errNum)
        oHashTable.Add("errMsg", errMsg)
        soutToJson = publicCls.toJson(oHashTable, False)
        Response.Write(soutToJson)
        Response.Flush()
        Response.End()
        Response.Close()
    End Sub

    ''' <summary>
    ''' A missing file is skipped and any delete failure is ignored, so cleanup never stops the
    ''' reply.
    ''' </summary>
    Private Sub subDelImgFile(ByVal GIFpath As String)
        Try
            Dim DelFile As IO.FileInfo
            DelFile = New IO.FileInfo(GIFpath)
            If DelFile.Exists Then
                DelFile.Delete()
            End If
        Catch ex As Exception

        End Try

    End Sub
#Region "验证码相关"
    ''' <summary>
    ''' Numeric values of the sType query parameter.
    ''' </summary>
    Enum SendOprType
        GetImg = 0
        GetVerity = 1
    End Enum

    ''' <summary>
    ''' Fallbacks used when verifyCodeAtLogin is absent or one of its items is empty.
    ''' </summary>
    Enum vfWebCfig
        vfShow = 1
        vfCodeNum = 4
        vfCodeMode = 1
        vfMode = 0      '不区分大小写
    End Enum
#End Region
End Class
